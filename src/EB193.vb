' Exports questionnaire answers for chosen classes to an Excel workbook instead of a PDF. Print
' records the user entity, caller IP and a view name, builds a CaracterizacaoTurmaHelper for the
' current year and school, and shows a selection form. The form's OnImprimir event calls
' StartPrinting, which runs the export on an ASyncTask and then publishes the .xlsx bytes on the
' bus. StartPrint reads the fields that Print sets, so Print must run first.
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class EB193
	Inherits ButtonReport
	Implements IAmReportButton
	Implements IHaveDadosSensiveis

	Private _send As Boolean = True
	Private _pdf As Byte()
	''' <summary>
	''' These four fields are set by Print and read later, on the task, by StartPrint when it calls
	''' ToExcel.
	''' </summary>
	Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
	Private _ip As String
	Private _vista As String
	Private _helper As CaracterizacaoTurmaHelper

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB193")
		ButtonToolTip = "Recolha de dados iniciais dos alunos para a caracterização da turma (exportação macro para Excel, por questionário)"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			' ButtonText already came from DevolveNomeRelatorioComCertificacao, and this passes it
			' through that method a second time.
			Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
		End Get
	End Property

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send
		Print()
	End Sub

	Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {}
		End Get
	End Property

	Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim _return As New Dictionary(Of ReportDataNeeded, Boolean)

			' No data flags are enabled. Every ReportDataNeeded value maps to False.
			For Each dataNeeded As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
				_return(dataNeeded) = False
			Next

			Return _return
		End Get
	End Property

	Private Sub Print()

		Dim helper As SessionHelper = SessionHelper.GetFromSession
		_entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
		_ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
		_vista = NomeReduzidoRelatorio & " Recolha de dados iniciais"

		_helper = New CaracterizacaoTurmaHelper(helper.AnoLectivo.Inteiro, ApplicationHelper.GetFromApplication.Escola.ID)
		Dim frm As New JEscolheQuestionarioETurmas
		frm.PopulateForm(_helper)
		' The handler is attached before ShowDialog, so the form's OnImprimir event reaches
		' StartPrinting.
		AddHandler frm.OnImprimir, AddressOf StartPrinting
		frm.ShowDialog()
	End Sub

	Private Sub StartPrinting(idQuestionario As String, turmas As List(Of DALDTOs.DTOTurmas))


		' An empty or missing class selection ends with a warning, and no task is started.
		If turmas Is Nothing OrElse Not turmas.Any Then
			MyMsg.W("Não selecionou qualquer turma.")
			Exit Sub
		End If
		Dim data As New EB193Data With {
			.IDQuestionario = idQuestionario,
			.Turmas = turmas
		}
		Dim tarefa As New ASyncTask(300, "", Nothing)
		' StartPrint runs first and fills _pdf with the workbook. FinishPrint then publishes those
		' bytes.
		tarefa.Run(Sub() StartPrint(data), Sub() FinishPrint(data))
	End Sub

	Private Sub StartPrint(param As EB193Data)
		_pdf = _helper.ToExcel(param.IDQuestionario, param.Turmas, _ip, _vista, _entUtilizador)
	End Sub

	Private Sub FinishPrint(param As EB193Data)
		' The file is sent for this session under the report's short name, with the .xlsx
		' extension and the spreadsheet content type.
		Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, _pdf, NomeReduzidoRelatorio, ".xlsx", DownloadContentType.OOXMLSpreadsheet))

	End Sub

	''' <summary>
	''' Carries the questionnaire id and the selected classes from StartPrinting into both task
	''' callbacks.
	''' </summary>
	Public Class EB193Data
		Inherits DTOReport
		Public Property IDQuestionario As String
		Public Property Turmas As List(Of DALDTOs.DTOTurmas)
	End Class



End Class
