Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports ProfissionalConfig

''' <summary>
''' Report button for absences per student and module, in hours. It builds one PDF synchronously for
''' one student or the whole class.
''' </summary>
Public Class P041
	Inherits ButtonReport_Profissional
	Implements IAmReportButton

	''' <summary>
	''' Chooses how ImprimeMapa041 delivers the PDF: True sends it as a file download, False
	''' publishes it on the bus. Only Print(send) sets it to False, and it is set back to True once
	''' that call's Print() returns.
	''' </summary>
	Private _send As Boolean = True
	''' <summary>
	''' Holds the bytes of the last exported PDF, which the PDF property returns. It stays Nothing
	''' until an export happens and keeps its previous value when a run finds no absences.
	''' </summary>
	Private _pdf As Byte()

	Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
	Private ServicoCurso As New CursoService
	Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService


	Public Sub New(nomeMenu As String)
		NomeOriginalBotao = "P041"
		ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
		ButtonToolTip = "Mapa de Faltas por Aluno/Módulo (em horas)"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	''' <summary>
	''' Stores the delivery mode, opens the student chooser through Print(), then puts _send back to
	''' True so that later clicks on the button download the file again.
	''' </summary>
	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send

		Print()
		_send = True
	End Sub


	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return ButtonText
		End Get
	End Property

	''' <summary>
	''' Maps every ReportDataNeeded value to False, so the report asks for none of the listed data.
	''' A new dictionary is built on each read.
	''' </summary>
	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim Result As New Dictionary(Of ReportDataNeeded, Boolean)
			For Each needDt As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
				Result(needDt) = False
			Next

			Return Result
		End Get
	End Property

	Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {NivelEnsino.Profissional}
		End Get
	End Property

	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	''' <summary>
	''' The chooser dialog runs ImprimeMapa041 through PodeImprimir, passing in the options picked
	''' by the user.
	''' </summary>
	Private Sub Print()
		Dim fr As New JEscolherAluno_Todos_SeleccionadoProfissional
		fr.PodeImprimir = AddressOf ImprimeMapa041
		fr.ShowDialog()
	End Sub

	Private Sub ImprimeMapa041(Todos As Boolean, ImpWord As Boolean, ImpExcel As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)
		Me.Cursor = Cursors.WaitCursor
		Dim sessao As SessionHelper = SessionHelper.GetFromSession
		Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication
		Dim dt_Table As New DataTable
		Dim lista As New List(Of Integer)

		' The class and enrolment IDs are read from the session's report context, not passed in as
		' arguments.
		Dim IDTurma As Integer = sessao.Report.FK_Turma
		Dim NomeTurma As String = sessao.Report.Nome_Turma
		Dim IDMatricula As Integer = sessao.Report.FK_Matricula

		If Todos = True Then
			For Each dt As DTOListaAlunosDirectorTurma In ServicoTurma.DaListaAlunosTurma(IDTurma)
				lista.Add(dt.IDMatricula)
			Next
		Else
			lista.Add(IDMatricula)
		End If

		' Besides the class and the enrolment list, the query gets three configuration inputs:
		' natural module ordering, the minutes-per-lesson formula value and whether summaries use
		' start and end hours. An empty result ends the method before any report is built.
		dt_Table = ServicoImpressoes.ImprimirMapa041(IDTurma, lista, App.Config_profissional.ConfigOrdemNAturalModulos, UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo(), App.Config_profissional.SumariosPorHoraInicioFim)
		If dt_Table.Rows.Count = 0 Then
			' The cursor is reset here because this early return skips the reset at the end.
			Me.Cursor = Cursors.Default
			MyMsg.W("Não existem Faltas para Imprimir.", "Impressões")
			Return
		End If

		' The main table is filled from the query result, and both subreports get the school's
		' logo table as their data source.
		Using Relat As New P41_Mapa_Faltas_Aluno_Modulo
			Relat.Database.Tables(0).SetDataSource(dt_Table)
			Relat.Subreports(0).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)
			Relat.Subreports(1).Database.Tables(0).SetDataSource(App.Escola_Profissional.LogotiposRelatoriosDataTable)

			' Each formula text is wrapped in single quotes so it becomes a Crystal string
			' literal. FazTexto is applied to most of the free text before it is quoted.
			Relat.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(App.Escola_Profissional.NomeImpressao) + "'"
			' Course name and start/end years are looked up by class ID and shown in the header
			' subreport.
			Relat.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(ServicoCurso.DaNomeCursoPelaTurma(IDTurma)) + "'"
			Relat.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(IDTurma) + "'"

			' Builds the class label from the year name, a space and the class name, for example
			' "'10º A'".
			Relat.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + sessao.AnoLectivoProfissional.AnoLectivoTexto + "'"
			Relat.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(sessao.ReportProfissional.NomeAnoDoProfissional + " " + NomeTurma) + "'"

			Relat.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P041'"
			Relat.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(App.Config_profissional.LicenciadoNosRelatorios) + "'"
			Relat.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" + App.Config_profissional.NomeEmpresaNosRelatorios + "'"
			' The Boolean is concatenated as "True" or "False", which is read as a boolean
			' literal.
			Relat.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & App.Config_profissional.MostraLicencaNosRelatorios & ""
			' The PDF is sent while the report is still open. The Using block disposes the report
			' afterwards.
			_pdf = Relat.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
			' Either delivery path uses the same bytes that were just stored in _pdf, so the PDF
			' property always matches what was last sent or published.
			If _send Then SendFile(_pdf, "Mapa_Faltas_Aluno_Modulo.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Aluno_Modulo", ".pdf", DownloadContentType.Pdf))
		End Using
		' Restores the normal cursor after the report has been disposed.
		Me.Cursor = Cursors.Default

	End Sub
End Class
