' Renders a caller-supplied text into the EB105 report and publishes it as a PDF into _pdf. The
' text must be assigned through the write-only Relatorio property before Print runs. With no text,
' Print returns without output and _pdf keeps its previous value. No data is marked as needed, and
' NiveisEnsino is empty.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Dates
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Shared

Public Class EB105
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB105")
        ButtonToolTip = "Relatório Geral"

        SetActionToPrintClick(AddressOf Print)

    End Sub
    Private _relatorio As String
    Private _send As Boolean = True
    Private _pdf As Byte()

    ''' <summary>
    ''' Hidden from the designer's property grid; this setter is the only way to supply the report
    ''' content.
    ''' </summary>
    <Browsable(False)>
    Public WriteOnly Property Relatorio As String
        Set(value As String)
            _relatorio = value
        End Set
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim l = New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim enumerator = [Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            While enumerator.MoveNext
                Dim item = enumerator.Current
                l(item) = False
            End While
            Return l
        End Get
    End Property
    Private Sub Print()
        ' In Visual Basic an unset string (Nothing) compares equal to "", so both unset and empty
        ' text end the call silently.
        If _relatorio = "" Then Return
        Dim app = ApplicationHelper.GetFromApplication()
        With app.Escola
            ' The wait cursor covers report construction and publishing, and is reset after the
            ' Using block.
            Me.Cursor = Cursors.WaitCursor
            Using r = New Relatorios.Alunos.EB105("EB105")
                r.SetToReport(_relatorio)
                ' Publishes this single report directly, with a fixed PDF type and ".pdf"
                ' extension, instead of going through a pre-print dialog.
                _pdf = PublishWithFileName(r, _send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
            End Using
            Me.Cursor = Cursors.Default
        End With
    End Sub
End Class
