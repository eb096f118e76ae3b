' Prints the assessment sheet for the technological aptitude test, for courses chosen in an
' options dialog. Print announces the click and opens the dialog with PrintReport as its callback,
' which receives the selected course ids, an observation and an output type. The service returns
' finished file bytes for the session's school year and the school's management body. PrintReport
' adds them as a page and publishes them under the report's short name.
Imports InovarServices
Imports InovarMais.Core.Extensions

Public Class S24
	Inherits ButtonTelerik
	Implements IAmReportButton


	Private _fromMatriculas As Boolean


	Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S24")
		ButtonToolTip = "Pauta de avaliação - Prova de aptidão tecnológica"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	Dim _send As Boolean = True
	Dim _pdf As Byte()

	''' <summary>
	''' Returns an empty dictionary, so no ReportDataNeeded item is marked as required.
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
		Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
		Dim myOpcoes As New JOpcoesS24
		myOpcoes.Populate()

		myOpcoes.Opcoes = AddressOf Me.PrintReport
		myOpcoes.ShowDialog()
	End Sub

	''' <summary>
	''' Maps the output type to an extension: Excel gives ".xls", Word 2007 gives ".doc" and PDF
	''' gives ".pdf". Any other type leaves the extension empty.
	''' </summary>
	Private Sub PrintReport(lIdCursos As List(Of Integer), observacao As String, tipo As InovarMais.Core.[Shared].DownloadContentType)
		Dim sessao = SessionHelper.GetFromSession
		Dim app = ApplicationHelper.GetFromApplication
		Dim ext As String = ""

		If tipo = InovarMais.Core.[Shared].DownloadContentType.TypeExcel Then
			ext = ".xls"
		End If

		If tipo = InovarMais.Core.[Shared].DownloadContentType.TypeWord2007 Then
			ext = ".doc"
		End If

		If tipo = InovarMais.Core.[Shared].DownloadContentType.TypePDF Then
			ext = ".pdf"
		End If

		Dim result As Byte() = InovarServices.EnsinoSecundario.Impressao.S24.GenerateReport(lIdCursos, observacao, tipo, sessao.AnoLectivo.Inteiro, app.Escola.TipoOrgaoGestao(), app.Escola.NomeOrgaoGestao(), "O(A) Diretor(a) de Curso", "")

		AddPage(result)
		' _send is passed as the last Print(send) call set it and keeps that value afterwards.
		_pdf = Me.PublishWithFileName(_send, tipo, ext, NomeReduzidoRelatorio, False)
	End Sub

End Class
