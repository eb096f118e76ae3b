Imports InovarMais.Reporting
Imports InovarMais.Core.Web.Extensions.UI

''' <summary>
''' Lets the user pick a questionnaire and a set of classes in a dialog, then builds a chart report
''' for them in the background and publishes it as a PDF download. Print records the current user
''' entity, caller IP and view name, fills the dialog for the session's school year and the
''' application's school, and subscribes StartPrinting to the dialog's OnImprimir event.
''' StartPrinting packs the choice into an EB193Data and runs StartPrint, then FinishPrint, through
''' ASyncTask. StartPrint leaves the generated report in _pdf, which FinishPrint and the PDF
''' property both read.
''' </summary>
Public Class EB193b
	Inherits ButtonReport
	Implements IAmReportButton, IHaveDadosSensiveis

	Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
	Private _ip As String
	Private _vista As String

	Sub New()
		' The label is built from this instance's ToString and the fixed code "EB193b".
		' NomeReduzidoRelatorio runs the same helper again on the resulting ButtonText.
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB193b")
		ButtonToolTip = "Recolha de dados iniciais dos alunos para a caracterização da turma (macro com gráficos, por questionário)"

		SetActionToPrintClick(AddressOf Print)
	End Sub

	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf.ToPDF
		End Get
	End Property

	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
		End Get
	End Property

	Private _send As Boolean = True

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		' The flag is stored first, and then the same dialog flow runs as for a plain button
		' click.
		_send = send
		Print()
	End Sub

	Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			' An empty array, so this report declares no teaching levels.
			Return New InovarServices.EnsinoBasico.NivelEnsino() {}
		End Get
	End Property

	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			' Every ReportDataNeeded value is mapped to False, so this report asks for none of the
			' listed shared data.
			Dim d As New Dictionary(Of ReportDataNeeded, Boolean)

			For Each el As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
				d(el) = False
			Next

			Return d
		End Get
	End Property

	''' <summary>
	''' Carries the dialog's choice from StartPrinting into both asynchronous steps.
	''' </summary>
	Public Class EB193Data
		Inherits DTOReport
		Property IDQuestionario As String
		Property Turmas As List(Of InovarServices.DALDTOs.DTOTurmas)
	End Class

	Private _pdf As Telerik.Reporting.Report

	Private Sub Print()

		Dim app As SessionHelper = SessionHelper.GetFromSession
		_entUtilizador = RGPD_Helper.GetEntidadeUtilizador
		_ip = Me.GetCallerIP
		_vista = NomeReduzidoRelatorio & " Recolha de dados iniciais"

		Dim c As New CaracterizacaoTurmaHelper(app.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Escola.ID)
		Dim jc As New JEscolheQuestionarioETurmas
		jc.PopulateForm(c)
		' The handler is attached after the form is populated and before it is shown. Each Print
		' call creates a new dialog with its own handler.
		AddHandler jc.OnImprimir, AddressOf StartPrinting

		jc.ShowDialog()

	End Sub

	Private Sub StartPrinting(idQuestionario As String, turmas As List(Of InovarServices.DALDTOs.DTOTurmas))

		' Warns and stops before any background work starts.
		If turmas Is Nothing OrElse Not turmas.Any Then
			MyMsg.W("Não selecionou qualquer turma.")
			Exit Sub
		End If

		Dim p As New EB193Data
		p.IDQuestionario = idQuestionario
		p.Turmas = turmas

		Dim r = New ASyncTask(300, "", Nothing)
		' Both steps capture the same parameters. FinishPrint publishes the report that StartPrint
		' stored in _pdf.
		r.Run(Sub() StartPrint(p), Sub() FinishPrint(p))
	End Sub

	Private Sub StartPrint(param As EB193Data)
		' ToDictionary throws if two selected classes share a PK_Turma.
		Dim d = param.Turmas.ToDictionary(Function(x) x.PK_Turma, Function(x) x.AppItem_)

		Dim t As New PlanoDeTurma.GraficosCaracterizacaoXService(d, param.IDQuestionario)
		' The school year comes from the first class only, e.g. 2023 gives "2023/2024". Class
		' names are joined with "/".
		_pdf = t.GenerateRptIsolado(param.Turmas.First.AnoLectivo & "/" & param.Turmas.First.AnoLectivo + 1, "EBX", String.Join("/", param.Turmas.Select(Function(x) x.NomeTurmaComNomeAnoEscolar)), False)


	End Sub

	Private Sub FinishPrint(param As EB193Data)
		' Pagination is updated before the report is published.
		Pagination.Add(ButtonText)
		Pagination.TotalPagesDone += 1
		Pagination.NewReport()
		' Always published as a PDF. The send flag from Print(send) is not consulted here.
		Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Me._pdf.ToPDF, NomeReduzidoRelatorio, ".pdf", Inovarmais.Core.Shared.DownloadContentType.Pdf))
	End Sub

End Class
