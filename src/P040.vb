' Builds a PDF absence map per subject and module for the class chosen in the session. Print opens
' a JEscolherDadosP040 dialog whose PodeImprimir callback is PreparaValores, which copies session
' and school settings into fields, builds the subject list and starts GeraMapa through
' StartAsyncTask with MostrarPDFGerado as the follow-up. GeraMapa renders one report per subject
' through Imprime, or two when a subject has more than seven modules, and collects the streams in
' _ListaPDF. MostrarPDFGerado merges them into _pdf and either downloads it or publishes it on the
' bus, depending on _send.
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports Newtonsoft.Json
Imports ProfissionalConfig
Imports System.IO
Imports System.Web

Public Class P040
	Inherits ButtonReport_Profissional
	Implements IAmReportButton

	''' <summary>
	''' Chooses between direct download (True) and publishing on the bus in MostrarPDFGerado; set by
	''' Print(send) and reset to True at the end of every run, including the early exits.
	''' </summary>
	Private _send As Boolean = True
	Private _pdf As Byte()

	Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
	Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService

	''' <summary>
	''' These values are captured once in PreparaValores so that GeraMapa and Imprime, running as
	''' the async task, read fields instead of the session.
	''' </summary>
	Private _FormulaMinutos As Double = 0.0
	Private _LogotiposRelatoriosDataTable As New DataTable
	Private _EscolaNomeEscolaImpressao As String = ""
	Private _AnoLectivoTexto As String = ""
	Private _LicenciadoNosRelatorios As String = ""
	Private _NomeEmpresaNosRelatorios As String = ""
	Private _MostraLicencaNosRelatorios As Boolean = False

	Private _LDisciplinas As New List(Of DTODisciplinasTurma)
	Private _IDTurma As Integer = 0
	Private _NomeTurma As String = ""
	Private _NomeAnoDoProfissional As String = ""

	''' <summary>
	''' Holds the exception text from GeraMapa; when it is not blank, MostrarPDFGerado shows it
	''' instead of producing the PDF.
	''' </summary>
	Private _ErroBarraProgresso As String = ""

	Private _SumariosPorHoraInicioFim As Boolean = False
	Private _NumeroOrdemTurma As Boolean = False

	''' <summary>
	''' One exported PDF stream per printed page set, in subject order; these are merged into _pdf.
	''' </summary>
	Private _ListaPDF As New List(Of Stream)

	Public Sub New(nomeMenu As String)
		NomeOriginalBotao = "P040"
		ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
		ButtonToolTip = "Mapa de Faltas por Disciplina/Modulo"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	''' <summary>
	''' Interface entry point: stores the delivery mode before the dialog opens, so the later
	''' MostrarPDFGerado uses it.
	''' </summary>
	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send

		Print()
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

	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			' Maps every ReportDataNeeded value to False, so this report declares no needed data.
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

	Private Sub Print()
		Dim fr As New JEscolherDadosP040
		fr.PodeImprimir = AddressOf PreparaValores
		fr.PopulateForm()
		fr.ShowDialog()
	End Sub

	''' <summary>
	''' Called by the dialog. With TodasAsDisciplinas it loads every subject of the class. Otherwise
	''' it builds a single DTODisciplinasTurma from the subject and shift offer chosen for absences,
	''' looks up the training component from the offer, and leaves the other fields zero or blank.
	''' </summary>
	Private Sub PreparaValores(TodasAsDisciplinas As Boolean, NumeroOrdemTurma As Boolean)
		Me.Cursor = Cursors.WaitCursor
		Dim sessao As SessionHelper = SessionHelper.GetFromSession
		Dim App As ApplicationHelper = ApplicationHelper.GetFromApplication

		_IDTurma = sessao.Report.FK_Turma
		_NomeTurma = sessao.Report.Nome_Turma
		_NomeAnoDoProfissional = sessao.ReportProfissional.NomeAnoDoProfissional
		_FormulaMinutos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
		_LogotiposRelatoriosDataTable = App.Escola_Profissional.LogotiposRelatoriosDataTable
		_EscolaNomeEscolaImpressao = UtilsProfissional.FazTexto(App.Escola_Profissional.NomeImpressao)
		_AnoLectivoTexto = sessao.AnoLectivoProfissional.AnoLectivoTexto
		_LicenciadoNosRelatorios = UtilsProfissional.FazTexto(App.Config_profissional.LicenciadoNosRelatorios)
		_NomeEmpresaNosRelatorios = App.Config_profissional.NomeEmpresaNosRelatorios
		_MostraLicencaNosRelatorios = App.Config_profissional.MostraLicencaNosRelatorios
		_SumariosPorHoraInicioFim = App.Config_profissional.SumariosPorHoraInicioFim

		_NumeroOrdemTurma = NumeroOrdemTurma

		' Both lists are cleared so a repeated print does not merge pages from an earlier run.
		_LDisciplinas.Clear()
		_ListaPDF.Clear()

		If TodasAsDisciplinas = True Then
			Dim fTurmaService As New InovarProfissionalDAL.DAL.TurmaService
			_LDisciplinas = fTurmaService.DaListaDisciplinasTurma(_IDTurma, 0, False)
		Else
			Dim IDDisciplina As Integer = sessao.ReportProfissional.Reporting_FK_Disciplina_ParaFaltas
			Dim IDCompForm As Integer = ServicoMatricula.DaIDComponenteFormacaoPelaOfertaTurno(sessao.ReportProfissional.Reporting_FK_OfertaTurno_ParaFaltas)
			Dim Disciplina As New Disciplina(IDDisciplina)
			_LDisciplinas.Add(New DTODisciplinasTurma(IDDisciplina, Disciplina.NomeExtenso, 0, 0, 0, "", "", 0, 0, "", IDCompForm))
		End If

		Me.Cursor = Cursors.Default

		If _LDisciplinas.Count = 0 Then
			MyMsg.W("Não existem Faltas para Imprimir", "Impressões")
			Return
		End If

		StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
	End Sub

	Private Sub GeraMapa()
		_ErroBarraProgresso = ""
		Try
			For Each DT As DTODisciplinasTurma In _LDisciplinas
				Dim DT_Table As New DataTable
				DT_Table = ServicoImpressoes.ImprimirMapa040(_IDTurma, DT.Pk_Disciplina, DT.NomeExtenso, _FormulaMinutos, DT.ID_ComponenteFormacao, _SumariosPorHoraInicioFim)
				' Subjects with no rows produce no page.
				If DT_Table.Rows.Count = 0 Then
					Continue For
				End If

				If _NumeroOrdemTurma Then
					DT_Table.OrderBy("NumOrdemTurma", True)
				Else
					DT_Table.OrderBy("Nome", True)
				End If

				Dim sAux As Stream

				' With start/end-time summaries, the hour columns overwrite the period columns for
				' all 14 modules and the total, so the report's period fields show hours.
				If _SumariosPorHoraInicioFim Then
					For Each linha As DataRow In DT_Table.Rows
						For i As Integer = 1 To 14
							linha("F_Tempos_M" & i) = linha("F_Horas_M" & i)
						Next
						linha("Total_T") = linha("Total_H")
					Next
				End If

				' A blank eighth module name means the subject has at most seven modules, so one
				' report is enough. Otherwise the table is printed twice: first with modules 1 to
				' 7 and totals zeroed, then a copy holding modules 8 to 14.
				If CStr(DT_Table.Rows(0)("NomeM8")) = "" Then
					sAux = Imprime(DT_Table, DT.NomeExtenso)
					If sAux IsNot Nothing Then
						_ListaPDF.Add(sAux)
					End If
				Else

					Dim DT_Table_1 As New DataTable
					' The copy is taken after the hour substitution but before the totals are
					' zeroed, so only the second page set carries the real totals.
					DT_Table_1 = DT_Table.Copy

					For Each Linha As DataRow In DT_Table.Rows
						Linha("Total_T") = "0"
						Linha("Total_H") = "0"
					Next

					DT_Table.AcceptChanges()

					sAux = Imprime(DT_Table, DT.NomeExtenso)
					If sAux IsNot Nothing Then
						_ListaPDF.Add(sAux)
					End If

					' Drops module columns 1 to 7 from the copy and then renames 8 to 14 down to 1
					' to 7. For example, F_Tempos_M9 becomes F_Tempos_M2, so the same layout,
					' which reads only Mod_1 to Mod_7, shows the second half.
					For i As Integer = 1 To 7

						DT_Table_1.Columns.Remove("F_Tempos_M" & i)
						DT_Table_1.Columns.Remove("F_Horas_M" & i)
						DT_Table_1.Columns.Remove("NomeM" & i)
					Next
					DT_Table_1.AcceptChanges()

					For i As Integer = 8 To 14
						DT_Table_1.Columns("F_Tempos_M" & i).ColumnName = "F_Tempos_M" & i - 7
						DT_Table_1.Columns("F_Horas_M" & i).ColumnName = "F_Horas_M" & i - 7
						DT_Table_1.Columns("NomeM" & i).ColumnName = "NomeM" & i - 7
					Next
					DT_Table_1.AcceptChanges()

					sAux = Imprime(DT_Table_1, DT.NomeExtenso)
					If sAux IsNot Nothing Then
						_ListaPDF.Add(sAux)
					End If

				End If
			Next
		Catch ex As Exception
			' A failure stops the remaining subjects. Streams already added stay in _ListaPDF, but
			' MostrarPDFGerado returns without merging them because the error text is set.
			_ErroBarraProgresso = ex.ToString()
		Finally
			' Signals the async task as finished on both the success and the error path.
			SetAsyncTaskAsFinished()
		End Try
		Me.Cursor = Cursors.Default
	End Sub

	''' <summary>
	''' Picks the layout without periods when summaries use start/end hours. It then binds the data
	''' and the logo table to both subreports, sets the formula fields, and exports a PDF stream.
	''' Module headings come from NomeM1 to NomeM7 of the first row, which GeraMapa guarantees
	''' exists.
	''' </summary>
	Private Function Imprime(DT As DataTable, NomeDisciplina As String) As Stream
		Dim res As Stream = Nothing

		Dim Relat As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
		If _SumariosPorHoraInicioFim = False Then
			Relat = New P40_Mapa_Faltas_Disciplina_Modulo
		Else
			Relat = New P40_MapaFaltasDisciplinaModuloSemTempo
		End If

		Using Relat

			Relat.Database.Tables(0).SetDataSource(DT)
			Relat.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
			Relat.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

			' String values are wrapped in single quotes to form Crystal string literals.
			Relat.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + _EscolaNomeEscolaImpressao + "'"
			Relat.DataDefinition.FormulaFields("AnoLectivo").Text = "'" + _AnoLectivoTexto + "'"
			Relat.DataDefinition.FormulaFields("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(_NomeAnoDoProfissional + " " + _NomeTurma) + "'"
			Relat.DataDefinition.FormulaFields("Disciplina").Text = "'" + UtilsProfissional.FazTexto(NomeDisciplina) + "'"
			' With hour-based summaries the minutes factor is fixed at 1. Otherwise the Double's
			' decimal comma is replaced by a dot so the formula reads a number; for example, 0,75
			' becomes 0.75.
			If _SumariosPorHoraInicioFim Then
				Relat.DataDefinition.FormulaFields("FormulaMinutos").Text = "1"
			Else
				Relat.DataDefinition.FormulaFields("FormulaMinutos").Text = Replace(_FormulaMinutos, ",", ".") & ""
			End If


			For i As Integer = 1 To 7
				Relat.DataDefinition.FormulaFields("Mod_" & i & "").Text = "'" & UtilsProfissional.FazTexto(CStr(DT.Rows(0)("NomeM" & i & ""))) & "'"
			Next
			Relat.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P040'"
			Relat.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & _LicenciadoNosRelatorios & "'"
			Relat.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
			' The Boolean is concatenated as its text, True or False, to form the formula value.
			Relat.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

			' The export happens inside Using, so the report document is disposed once the stream
			' has been produced.
			res = Relat.ExportToStream(ExportFormatType.PortableDocFormat)
		End Using

		Return res
	End Function

	Private Sub MostrarPDFGerado()

		' On error no PDF is built and the delivery mode is reset.
		If Trim(_ErroBarraProgresso) <> "" Then
			MyMsg.Print(_ErroBarraProgresso)
			_send = True
			Return
		End If

		' The list can be empty even with subjects selected, when every subject returned no rows.
		If _ListaPDF.Count = 0 Then
			MyMsg.W("Não existem dados para Imprimir.", "Impressões")
			_send = True
			Return
		End If

		' Merges all page sets into one PDF stored in _pdf, which the PDF property exposes.
		_pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
		If _send Then SendFile(_pdf, "MapaFaltasDisciplinaModulo.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "MapaFaltasDisciplinaModulo", ".pdf", DownloadContentType.Pdf))
		_send = True

	End Sub

End Class
