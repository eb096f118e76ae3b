' Prints the EB128 report as a report button: a click or a Print(send) call fetches one data table
' from ImpressoesService.GetMapaEB128, maps its rows into Formula.Lista, binds that to the report
' and publishes it. The result of publishing is kept in _pdf and exposed through PDF, while _send
' carries the send flag from Print(send) into the publish call. The report reads no session
' filter, and NeededData requests no collected data.
Imports Relatorios.Alunos.EB128
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico

Public Class EB128
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Starts True, so a click before any Print(send) call publishes with True; after such a call
    ''' the flag keeps the last value given.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB128")
        Me.ButtonToolTip = "Relação de Monitores das Empresas"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {} ' em todos
        End Get
    End Property
    ''' <summary>
    ''' Quais os dados necessários a recolher
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim load As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is set to False, so the dictionary lists all of them
            ' and requests none.
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                load(item) = False
            Next
            Return load
        End Get
    End Property


    Private Sub Print()
        Me.Cursor = Cursors.WaitCursor
        Using Datatable = (New InovarServices.EnsinoBasico.ImpressoesService).GetMapaEB128
            ' The cursor is restored here because Exit Sub skips the reset at the end of the
            ' method.
            If Not Datatable.HasRows Then
                Me.Cursor = Cursors.Default
                MyMsg.W("Não existem dados para imprimir")
                Exit Sub
            End If
            Using Report As New Global.Relatorios.Alunos.EB128.Relatorio("EB128")
                Dim formula As New Formula
                ' Each row becomes a Formula.Dados item; the Using blocks dispose the report and
                ' the table once publishing returns.
                formula.Lista = Datatable.ToTypedList(Of Formula.Dados)()
                Report.SetToReport(formula)
                Me._pdf = PublishWithFileName(Report, Me._send, [Shared].DownloadContentType.PDF_FILE, ".pdf", Me.NomeReduzidoRelatorio)
            End Using
        End Using
        Me.Cursor = Cursors.Default
    End Sub
End Class
