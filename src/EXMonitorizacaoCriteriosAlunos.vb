' Exports the student-criteria monitoring table from the session to Excel. The export either
' downloads the file or publishes a print message on the bus. Print(send) sets _send, runs the
' private Print and then sets the flag back to True. The private Print warns and stops when no
' table exists. Otherwise it stores the bytes in PDF in both cases before sending or publishing
' them.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports i9.Services.AtividadesExtra

''' <summary>
''' Excel export of student criteria monitoring. A click downloads it; Print(False) keeps the
''' bytes in PDF and hands them to the host instead.
''' </summary>
Public Class EXMonitorizacaoCriteriosAlunos
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Sub New()
        MyBase.New()
        ' The label is built from this instance's ToString and "EX".
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EX")
        ButtonToolTip = "Exportar para Excel"
        SetCustomTemplate("BtReportExcel_Style")
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The short name passes the current label through PrintHelper once more, rather than
            ' returning ButtonText as it is.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        ' Restoring True makes later user clicks download again.
        _send = True
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' An empty dictionary: no ReportDataNeeded entries are listed.
            Dim r As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Return r
        End Get
    End Property

    Private Sub Print()
        Dim _dt As DataTable = SessionHelper.GetFromSession.Report.MonitorizacaoCriteriosAlunosToExcel
        ' With no table there is nothing to export: the user gets a warning and PDF keeps its
        ' earlier value.
        If _dt Is Nothing Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        Dim _filebytes As Byte() = _dt.ExportToNewXLSXByteArrayExcel()
        _pdf = _filebytes
        ' When not sending, an ImprimeRelatorio message carries the session id, bytes, base name,
        ' ".xlsx" and the content type to the bus.
        If _send Then Me.SendFile(_pdf, "monitorizacaocriteriosalunos.xlsx", DownloadContentType.ExcelXLSX) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "monitorizacaocriteriosalunos", ".xlsx", DownloadContentType.ExcelXLSX))
    End Sub

End Class
