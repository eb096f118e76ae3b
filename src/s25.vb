' Prints the assessment sheet for workplace training (FCT) for the class selected in the session.
' Print opens the pre-print dialog offering PDF, Word or Excel. PrintReport, called back with the
' chosen format, has the service build a Telerik report for that class and the school's management
' body. It then publishes the report under the short name and keeps the returned bytes for the PDF
' property.
Imports InovarServices
Imports InovarMais.Core.Extensions

Public Class S25
	Inherits ButtonTelerik
	Implements IAmReportButton


	Private _fromMatriculas As Boolean


	Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S25")
		ButtonToolTip = "Pauta de avaliação - formação em contexto de trabalho (FCT)"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	Dim _send As Boolean = True
	Dim _pdf As Byte()

	''' <summary>
	''' Empty dictionary: no ReportDataNeeded item is marked as required, although PrintReport reads
	''' the class id from the session report.
	''' </summary>
	Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim _ret As New Dictionary(Of ReportDataNeeded, Boolean)
			Return _ret
		End Get
	End Property

	Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
		End Get
	End Property

	ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return ButtonText
		End Get
	End Property

	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send
		Print()
	End Sub


	Private Sub Print()
		PrePrint.Open(AddressOf PrintReport, PrePrint.Opcao.PDF_DOC_Excel)

	End Sub

	Private Sub PrintReport(data As PrePrintDTO)
		Dim sessao = SessionHelper.GetFromSession
		Dim app = ApplicationHelper.GetFromApplication
		Dim r As Telerik.Reporting.Report = InovarServices.EnsinoSecundario.Impressao.S25.Generate(sessao.Report.FK_Turma, data.Formato, app.Escola.TipoOrgaoGestao(), app.Escola.NomeOrgaoGestao(), "")
		' The last Print(send) value decides whether the report is sent, and it is not reset here.
		_pdf = Me.PublishWithFileName(r, _send, data.Formato, data.Extensao, NomeReduzidoRelatorio)
	End Sub

End Class
