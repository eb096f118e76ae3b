' Builds the recovery-period module assessment sheet (with class column) as Crystal Reports PDF or
' Excel output, and serves it as a download or publishes it on the message bus. Print checks the
' session selection and opens a choice dialog whose callback, ImprimeMapa003b, caches school and
' year settings in fields and then takes one of two paths. A chosen discipline set is filled and
' sent at once; the all-disciplines path runs FillDT per discipline inside a progress-bar task,
' and AbreRelatorio sends the result when that task ends. FillDT reuses the shared _DT table and
' appends one exported stream per module to _ListaPDF, which both send paths merge or zip.
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.GLOBAL_.Profissional


Public Class P003b
	Inherits ButtonReport_Profissional
	Implements IAmReportButton

	'Button properties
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
	''' A new dictionary is built on each read, mapping every ReportDataNeeded value to False.
	''' </summary>
	Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim res = New Generic.Dictionary(Of ReportDataNeeded, Boolean)

			For Each rdn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
				res(rdn) = False
			Next

			Return res
		End Get
	End Property
	Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario_Profissional}
		End Get
	End Property

	''' <summary>
	''' Chooses between a browser download (True) and a bus message; Print(send) overrides it for
	''' one call only.
	''' </summary>
	Private _send As Boolean = True

	'Send the PDF
	Private _pdf As Byte()
	''' <summary>
	''' Holds the bytes of the last merged PDF or zipped Excel set, filled by whichever path sends
	''' the report.
	''' </summary>
	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public Sub New(nomeMenu As String)
		MyBase.New()

		'Initialize Button properties
		NomeOriginalBotao = "P003b"
		ButtonToolTip = "Pauta de avaliação por módulo - Época de recuperação (com turma)"
		' The displayed caption comes from the school service, keyed by the menu name and by the
		' button's own code.
		ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

		SetActionToPrintClick(AddressOf Print)
	End Sub

	''' <summary>
	''' _send is restored to True after the call, so later clicks download the file again.
	''' </summary>
	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send
		Print()
		_send = True
	End Sub

	Private ServicoProvasRecuperacao As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
	Private ServicoUtil As New InovarProfissionalDAL.DAL.UtilService
	Private sHabilitacoes As New InovarProfissionalDAL.DAL.HabilitacaoService
	Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
	Dim _AnoLectivoInteiro As Integer = 0
	Dim _AnoCurricular123 As Boolean = False
	Dim _ConfigOrdemNAturalModulos As Boolean = False
	''' <summary>
	''' Collects one exported stream per module with data; it is cleared at the start of each run
	''' and merged or zipped at the end.
	''' </summary>
	Private _ListaPDF As New List(Of IO.Stream)
	Private _LogotiposRelatoriosDataTable As New DataTable
	Private _NomeImpressao As String = ""
	Private _AnoLectivoTexto As String = ""
	Private _TipoOrgaoGestao As String = ""
	Private _LicenciadoNosRelatorios As String = ""
	Private _NomeEmpresaNosRelatorios As String = ""
	Private _MostraLicencaNosRelatorios As Boolean = False
	Private _IDEscola As Integer = 0
	''' <summary>
	''' Reused for every module: FillDT clears it before each module, and its column order must
	''' match the object arrays added in FillDT.
	''' </summary>
	Private _DT As New DataTable
	Private _PKEpocaRecuperacao As Integer = 0
	Private _SoPositivas As Boolean = False
	Private _MostrarFolhaLivro As Boolean = False
	Private _ImpExcel As Boolean = False
	Private _ErroBarraProgresso As String = ""
	''' <summary>
	''' Kept as a field so AbreRelatorio, run as the completion callback, can close the same
	''' progress window.
	''' </summary>
	Private PBar As TaskBarEx.FrmProgressBar
	Dim _TituloDT As String = "O D.T. / D.C.,"
	Dim _ImprimeData As Boolean = True

	Private Sub Print()
		Dim SessionHelper As SessionHelper = SessionHelper.GetFromSession
		Dim ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

		' Nothing is printed until at least one recovery-period discipline is selected in the
		' session.
		If SessionHelper.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao.Count = 0 Then
			MyMsg.W("Não indicou a disciplina.", "Impressões")
			Return
		End If

		' Schools in the business-context list get a different signature title on the sheet.
		If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(ApplicationHelper.Escola_Profissional.NIF) Then
			_TituloDT = "O O.E. / D.C.,"
		End If

		' The dialog calls ImprimeMapa003b with the user's choices; no printing happens here.
		Dim EscolherDados As New JEscolherDadosP003 With {.PodeImprimir = AddressOf ImprimeMapa003b}
		EscolherDados.PopulateForm(True)
		EscolherDados.ShowDialog()

	End Sub

	''' <summary>
	''' The cursor is reset on each early return and after sending; in the all-disciplines path
	''' AbreRelatorio resets it instead.
	''' </summary>
	Private Sub ImprimeMapa003b(TodasDisciplinasModulos As Boolean, TodosModulos As Boolean, SoPositivas As Boolean, TodosResultados As Boolean, MostrarLivroFolha As Boolean, ImpExcel As Boolean, ImprimeData As Boolean)

		Me.Cursor = Cursors.WaitCursor

		Dim SessionHelper As SessionHelper = SessionHelper.GetFromSession
		Dim ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

		_ImprimeData = ImprimeData

		' The active recovery period for the school and school year supplies the key used for
		' every student query below.
		Dim UltimaIDEpocaRecuperacao = ServicoProvasRecuperacao.DaEpocaRecuperacaoActiva(ApplicationHelper.Escola.ID, SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro)

		' Clearing here keeps streams from an earlier run out of this report.
		_ListaPDF.Clear()
		_ImpExcel = ImpExcel

		'Configurar DT
		_DT = New DataTable
		' These seven columns, in this order, are the row layout FillDT adds and the report
		' templates read.
		_DT.Columns.Add("NumProcesso", GetType(Integer))
		_DT.Columns.Add("Nome", GetType(String))
		_DT.Columns.Add("Classificação Final", GetType(String))
		_DT.Columns.Add("Aprovado", GetType(String))
		_DT.Columns.Add("Turma", GetType(String))
		_DT.Columns.Add("Livro", GetType(String))
		_DT.Columns.Add("Folha", GetType(String))
		_DT.AcceptChanges()

		'Variaveis globais interessantes

		_AnoLectivoInteiro = SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro
		' Settings are copied into fields so FillDT and the report export can read them inside the
		' background task without the session helpers.
		_AnoCurricular123 = ApplicationHelper.Config_profissional.AnoCurricular123
		_ConfigOrdemNAturalModulos = ApplicationHelper.Config_profissional.ConfigOrdemNAturalModulos
		_LogotiposRelatoriosDataTable = ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable
		_NomeImpressao = ApplicationHelper.Escola_Profissional.NomeImpressao
		_AnoLectivoTexto = SessionHelper.AnoLectivoProfissional.AnoLectivoTexto
		_TipoOrgaoGestao = ApplicationHelper.Escola.TipoOrgaoGestao
		_LicenciadoNosRelatorios = ApplicationHelper.Config_profissional.LicenciadoNosRelatorios
		_NomeEmpresaNosRelatorios = ApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios
		_MostraLicencaNosRelatorios = ApplicationHelper.Config_profissional.MostraLicencaNosRelatorios
		_IDEscola = ApplicationHelper.Escola.ID
		_PKEpocaRecuperacao = UltimaIDEpocaRecuperacao.PK_EpocaRecuperacao
		_SoPositivas = SoPositivas
		_MostrarFolhaLivro = MostrarLivroFolha

		' Chooses between every discipline of the period, shown with a progress bar, and only the
		' disciplines selected in the session.
		If TodasDisciplinasModulos Then

			Dim ListaDisciplinasEpocaRecuperacao = ServicoProvasRecuperacao.DaListaDisciplinasProvasRecuperacaoWeb(UltimaIDEpocaRecuperacao.PK_EpocaRecuperacao)
			Dim ListaDisciplinasEpocaRecuperacaoFiltrada = New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinaEpocaRecuperacao)
			' Teachers who are not administrators only get disciplines whose PKs appear in their
			' own exam list, grouped by discipline name.
			If SessionHelper.User.E_Professor AndAlso Not SessionHelper.User.E_Administrador Then
				Dim ListaPKsDisciplinasExames = New InovarProfissionalDAL.DAL.ProfessorWebServise().DaListaDisciplinasExamesEpocaRecuperacaoDoProfessor(SessionHelper.User.IDProfessor, SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro, ApplicationHelper.Escola.ID)
				For Each linhadisciplina In ListaDisciplinasEpocaRecuperacao
					Dim DisciplinaTemp = linhadisciplina._NomeDisciplina
					For Each PKDisciplina In linhadisciplina._LPKsDisciplina
						If ListaPKsDisciplinasExames.Contains(PKDisciplina) Then
							' Entries are merged by name: if "Matemática" has PKs {10, 11} and the
							' teacher holds only 11, the filtered list gets "Matemática" with
							' {11}.
							Dim linhatemp = ListaDisciplinasEpocaRecuperacaoFiltrada.FirstOrDefault(Function(x) x._NomeDisciplina = DisciplinaTemp)
							If linhatemp Is Nothing Then
								ListaDisciplinasEpocaRecuperacaoFiltrada.Add(New InovarProfissionalDAL.DALDTOs.DTODisciplinaEpocaRecuperacao((New Integer() {PKDisciplina}).ToList, DisciplinaTemp))
							Else
								linhatemp._LPKsDisciplina.Add(PKDisciplina)
							End If
						End If
					Next
				Next
			Else
				' Administrators and non-teachers keep the full list unchanged.
				ListaDisciplinasEpocaRecuperacaoFiltrada = ListaDisciplinasEpocaRecuperacao
			End If
			GeraTodasDisciplinas(ListaDisciplinasEpocaRecuperacaoFiltrada)

		Else

			Dim Disciplinas As List(Of Integer) = SessionHelper.ReportProfissional.Reporting_FK_Disciplina_EpocaRecuperacao
			Dim ListaModulosDS As DataSet = (New ProfissionalProvasRecuperacaoService).DaListaModulosProvaRecuperacao(SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro, Disciplinas, ApplicationHelper.Escola.ID)

			' With a single module chosen, every module row but that one is dropped from the
			' dataset before filling.
			If Not TodosModulos Then

				If SessionHelper.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao = 0 Then
					MyMsg.W("Não seleccionou o módulo.", "Impressões")
					Me.Cursor = Cursors.Default
					Return
				End If

				For Each linha As DataRow In ListaModulosDS.Tables(0).Rows
					If CInt(linha("IDModulo")) <> SessionHelper.ReportProfissional.Reporting_FK_Modulo_EpocaRecuperacao Then linha.Delete()
				Next
				' AcceptChanges commits the deletions, so FillDT only enumerates the chosen
				' module's rows.
				ListaModulosDS.AcceptChanges()

			End If

			FillDT(ListaModulosDS)

			' An empty stream list means no module returned students.
			If _ListaPDF.Count = 0 Then
				MyMsg.W("Não existem dados para imprimir.", "Impressões")
			ElseIf _ImpExcel Then
				' Excel exports are zipped as separate .xls files; PDFs are joined into a single
				' document.
				_pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".xls")
				If _send Then SendFile(_pdf, "Pauta_Recuperacao_Modulo_Turma.zip", InovarMais.Core.Shared.DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Recuperacao_Modulo_Turma", ".zip", InovarMais.Core.Shared.DownloadContentType.Excel))
			Else
				_pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
				If _send Then SendFile(_pdf, "Pauta_Recuperacao_Modulo_Turma.pdf", InovarMais.Core.Shared.DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Recuperacao_Modulo_Turma", ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf))
			End If

			Me.Cursor = Cursors.Default

		End If

	End Sub

	''' <summary>
	''' The work runs inside the progress bar's task; sending happens later in AbreRelatorio,
	''' registered as the completion callback.
	''' </summary>
	Private Sub GeraTodasDisciplinas(ByVal LFinal As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinaEpocaRecuperacao))

		_ErroBarraProgresso = ""

		Dim UserNameTmp As String = ApplicationHelper.GetFromApplication.Config_profissional.LogUtilizadorIP
		PBar = New TaskBarEx.FrmProgressBar("P003b_" & UserNameTmp, True)

		' One extra step is kept for the final "Finalizado" report: with 3 disciplines the bar
		' runs 1 to 4 and labels read "(1 de 4)" and so on.
		Dim NumMaxItens As Integer = LFinal.Count + 1

		PBar.SetTitle("P003b")
		PBar.SetMinMaxProgressBar(1, NumMaxItens)
		' AbreRelatorio is registered before RunTask so it is known when the task finishes.
		PBar.Terminou(AddressOf AbreRelatorio)

		Dim numItem = 1

		Try

			' Each discipline entry may carry several PKs, all loaded together as one module
			' query.
			PBar.RunTask(
			 Sub()
				 For Each ltemp In LFinal
					 PBar.ReportProgress(numItem, Nothing, ltemp._NomeDisciplina & " (" & numItem & " de " & NumMaxItens & ")")
					 Dim Disciplinas As List(Of Integer) = ltemp._LPKsDisciplina
					 Dim ListaModulosDS As DataSet = (New ProfissionalProvasRecuperacaoService).DaListaModulosProvaRecuperacao(_AnoLectivoInteiro, Disciplinas, _IDEscola)
					 FillDT(ListaModulosDS)
					 numItem = numItem + 1
				 Next
				 PBar.ReportProgress(NumMaxItens, Nothing, "Finalizado")
			 End Sub)
		Catch ex As Exception
			' An exception raised out of RunTask is kept as text so AbreRelatorio can show it
			' instead of sending.
			_ErroBarraProgresso = ex.ToString
		End Try

	End Sub

	''' <summary>
	''' Closes the progress window first, then either reports the stored error or sends the
	''' collected streams just as the direct path does.
	''' </summary>
	Private Sub AbreRelatorio()
		If PBar IsNot Nothing Then
			PBar.CloseAndDispose()
		End If
		' When an error was recorded, nothing is sent, even if some streams were produced.
		If Trim(_ErroBarraProgresso) <> "" Then
			MyMsg.Print(_ErroBarraProgresso)
			Me.Cursor = Cursors.Default
			Exit Sub
		End If

		Me.Cursor = Cursors.WaitCursor

		If _ListaPDF.Count = 0 Then
			MyMsg.W("Não existem dados para imprimir.", "Impressões")
		ElseIf _ImpExcel Then
			_pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".xls")
			If _send Then SendFile(_pdf, "Pauta_Recuperacao_Modulo_Turma.zip", InovarMais.Core.Shared.DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Recuperacao_Modulo_Turma", ".zip", InovarMais.Core.Shared.DownloadContentType.Excel))
		Else
			_pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
			If _send Then SendFile(_pdf, "Pauta_Recuperacao_Modulo.pdf", InovarMais.Core.Shared.DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Recuperacao_Modulo", ".pdf", InovarMais.Core.Shared.DownloadContentType.Pdf))
		End If

		Me.Cursor = Cursors.Default

	End Sub

	Private ReadOnly sAval As New InovarServices.Profissional.UtilsAvaliacoesService
	''' <summary>
	''' Takes a module dataset, writes one sheet per module into _ListaPDF, and fills _DT with that
	''' module's students across every discipline linked to it.
	''' </summary>
	Private Sub FillDT(ByVal DS As DataSet)

		Dim DataProva As String = ""
		Dim NomeDisciplina As String = ""

		'Criar Dicionário com os módulos de cada disciplina
		Dim ListaModulos As New Generic.Dictionary(Of Integer, List(Of Integer))
		' The dictionary maps each module ID to its distinct discipline IDs, so a module shared by
		' several disciplines yields a single sheet; missing values read as 0.
		For Each linha As DataRow In DS.Tables(0).Rows
			Dim IDModulo = DataRows.Try(linha, "IDModulo", 0)
			Dim FK_Disciplina = DataRows.Try(linha, "FK_Disciplina", 0)
			If Not ListaModulos.ContainsKey(IDModulo) Then
				ListaModulos.Add(IDModulo, New List(Of Integer))
			End If
			If Not ListaModulos(IDModulo).Contains(FK_Disciplina) Then
				ListaModulos(IDModulo).Add(FK_Disciplina)
			End If
		Next

		Dim IDModulo2 As Integer
		Dim IDDisciplina As Integer
		For Each ChaveTemp In ListaModulos.Keys
			IDModulo2 = ChaveTemp
			' Rows from the previous module are removed, so each sheet holds one module only.
			_DT.Clear()

			For Each IDDis In ListaModulos(ChaveTemp)
				IDDisciplina = IDDis
				' The discipline name is read once per FillDT call, from the first discipline met,
				' and used as the title for every module in that call.
				If Trim(NomeDisciplina) = "" Then
					Dim Disciplina As New InovarProfissionalDAL.DAL.Disciplina(IDDisciplina)
					NomeDisciplina = Disciplina.NomeExtenso
				End If
				' The last flag passes the "only positive" choice from the dialog to the student
				' query.
				Dim LIDsrp = ServicoProvasRecuperacao.DaListaAlunosProvaRecuperacaoWeb_P003(_PKEpocaRecuperacao, IDDisciplina, IDModulo2, _SoPositivas)
				Dim LIDLinhasMatricModulo = New List(Of Integer)
				Dim DicNotasMAB = New Generic.Dictionary(Of Integer, List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOLinhaMatricModHistorico))
				' History is fetched in one call for the distinct enrolment-module lines, and only
				' when there are students.
				If LIDsrp.Count > 0 Then
					LIDLinhasMatricModulo = (From x In LIDsrp
											Select x.FK_LinhaMatriculaModulo).Distinct.ToList
					DicNotasMAB = sAval.GetLinhaMatriculaModuloHistorico(LIDLinhasMatricModulo, False, True)
				End If

				For Each rp In LIDsrp

					Dim Aprovado As String = ""
					Dim NotaExtenso = GetNotaExtenso(rp.Nota)
					Dim Livro As String = ""
					Dim Folha As String = ""
					Dim NotaFinalAposTeste As String = ""

					If _MostrarFolhaLivro Then
						Dim termosidentidade As List(Of String) = sHabilitacoes.GetLivroFolhaTermos(rp.FK_Aluno)
						' The returned list must hold at least two items: book first, then sheet.
						Livro = termosidentidade.Item(0)
						Folha = termosidentidade.Item(1)
					End If

					NotaFinalAposTeste = rp.Nota & " (" & NotaExtenso & ")"

					' A missed test shows "Faltou" and "--"; a grade of 9.5 or more passes; below
					' that it fails and, when history exists, the first history grade replaces the
					' shown result.
					If rp.Faltou_Prova = True Then
						Aprovado = "Faltou"
						NotaFinalAposTeste = "--"
					ElseIf rp.Nota >= 9.5 Then
						Aprovado = "Aprovado"
					Else
						Aprovado = "Reprovado"
						If DicNotasMAB.ContainsKey(rp.FK_LinhaMatriculaModulo) Then
							Dim notatemp As Double = DicNotasMAB(rp.FK_LinhaMatriculaModulo)(0)._Nota
							NotaFinalAposTeste = notatemp & " (" & GetNotaExtenso(notatemp) & ")"
						End If
					End If

					' DataProva keeps the last date seen, so one date is shown for the whole
					' module sheet.
					If rp.Data.HasValue Then
						DataProva = CStr(rp.Data.Value)
					End If

					' The array order must match the columns defined in ImprimeMapa003b.
					_DT.Rows.Add(New Object() {rp.Processo, rp.Nome, NotaFinalAposTeste, Aprovado, ServicoTurma.DaNomeDaTurma(rp.FK_Turma, _AnoCurricular123), Livro, Folha})

					_DT.AcceptChanges()

				Next

			Next

			' Modules with no students produce no sheet.
			If _DT.Rows.Count <> 0 Then

				Dim mod1 = New InovarProfissionalDAL.DAL.ModuloCurricular(IDModulo2)
				Dim tempmod = mod1.Codigo & " - " & mod1.Designacao
				' The code prefix is kept only when the natural module order setting is on; for
				' example "M5 - Funções" versus "Funções".
				If Not _ConfigOrdemNAturalModulos Then
					tempmod = mod1.Designacao
				End If

				' FillDT always asks for a stream, so nothing is sent from inside the export.
				Dim S As IO.Stream = ImprimeProvasRecuperacao(_DT, tempmod, NomeDisciplina, DataProva, True, _MostrarFolhaLivro, _ImpExcel)
				If S IsNot Nothing Then
					_ListaPDF.Add(S)
				End If

			End If

		Next

	End Sub

	''' <summary>
	''' Spells out a grade by splitting its text on a comma, which depends on the current culture
	''' writing decimals with a comma.
	''' </summary>
	Private Function GetNotaExtenso(ByVal Nota As Double) As String

		Dim tempNotaPorExtenso As String
		' With a comma separator, 9.5 becomes "9,5" and returns PorExtenso2(9) & " vírgula " &
		' PorExtenso2(5); a whole number gives one part only.
		Dim NotaPartida() As String = Split(CStr(Nota), ",")
		If NotaPartida.Length = 1 Then
			tempNotaPorExtenso = ServicoUtil.PorExtenso2(CInt(NotaPartida(0)))
		ElseIf NotaPartida.Length = 2 Then
			tempNotaPorExtenso = ServicoUtil.PorExtenso2(CInt(NotaPartida(0))) & " vírgula " & ServicoUtil.PorExtenso2(CInt(NotaPartida(1)))
		Else
			tempNotaPorExtenso = ""
		End If

		Return tempNotaPorExtenso

	End Function

	''' <summary>
	''' Fills a Crystal Reports template with the table and the cached school settings, and returns
	''' the exported stream or Nothing when it sends the file itself.
	''' </summary>
	Private Function ImprimeProvasRecuperacao(ByVal DT As Data.DataTable, ByVal Modulo As String, ByVal NomeDisciplina As String, ByVal DataProva As String, ByVal GravarFicheiro As Boolean, ByVal MostrarLivroFolha As Boolean, ByVal ImpExcel As Boolean) As System.IO.Stream

		Dim tempS As IO.Stream = Nothing

		Dim Doc As CrystalDecisions.CrystalReports.Engine.ReportDocument

		' The book/sheet choice picks the template, which must match the table's Livro and Folha
		' columns.
		If MostrarLivroFolha Then
			Doc = New P03b_Pauta_Recuperacao_Modulo_ComTurma_LivroFolha
		Else
			Doc = New P03b_Pauta_Recuperacao_Modulo_ComTurma
		End If

		' The Using block disposes the report document after export; the returned stream stays
		' valid.
		Using Doc

			Doc.Database.Tables(0).SetDataSource(DT)

			' Both subreports read the school logo table: the first is the header, the second the
			' footer.
			Doc.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
			Doc.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

			Doc.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_NomeImpressao) & "'"

			' Text formula fields are wrapped in single quotes so the report reads them as string
			' literals.
			Doc.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
			Doc.DataDefinition.FormulaFields("NomeDisciplina").Text = "'" & UtilsProfissional.FazTexto(NomeDisciplina) & "'"
			Doc.DataDefinition.FormulaFields("DataProfessor").Text = "'" & DataProva & "'"
			Doc.DataDefinition.FormulaFields("NomeModulo").Text = "'" & UtilsProfissional.FazTexto(Modulo) & "'"
			Doc.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & _TipoOrgaoGestao & "'"
			Doc.DataDefinition.FormulaFields("TituloDT").Text = "'" & _TituloDT & "'"

			Doc.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P003b'"
			Doc.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
			Doc.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
			' These booleans are passed as plain text rather than quoted strings.
			Doc.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(_MostraLicencaNosRelatorios)
			Doc.Subreports(1).DataDefinition.FormulaFields("MostraDataImpressao").Text = CStr(_ImprimeData)

			If GravarFicheiro Then
				' The stream is exported as Excel or PDF, following the user's choice.
				tempS = Doc.ExportToStream(If(ImpExcel, CrystalDecisions.Shared.ExportFormatType.Excel, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat))
			Else
				' With GravarFicheiro False the file is sent straight away and the function
				' returns Nothing.
				SendFile(Doc.ExportToStream(InovarMais.Core.Shared.DownloadContentType.Pdf.ToCrystalFormat), "Pauta_Recuperacao_Modulo_Turma.pdf", If(ImpExcel, InovarMais.Core.Shared.DownloadContentType.Excel, InovarMais.Core.Shared.DownloadContentType.Pdf))
			End If

		End Using

		Return tempS

	End Function

End Class
