' Builds a biographical record for upper-secondary students and publishes all of its pages as one
' document. It can print one selected student, the session's listed enrolments, or every student
' of the selected class. Clicking the button opens the pre-print dialog. Its callback,
' StartPrinting, validates the selection, resets the per-run audit state, adds one page per
' student through GerarMapa, publishes once and then writes a data-protection access log. Each
' page is either a blank form or a full record built from a service DataTable plus identity,
' guardian, averages, transfer and FCT data. PreencheIdent adds one entry per student to
' _idAlunoIdMatricula, which SaveRGPDLog then consumes.
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos.S23a

Public Class S23
	Inherits ButtonTelerik
	Implements IAmReportButton
	Implements IHaveDadosSensiveis


	Private _fromMatriculas As Boolean

	''' <summary>
	''' Carries the data for one run to every page-building method. PK_Aluno is overwritten for each
	''' student in turn, so one instance serves the whole loop.
	''' </summary>
	Private Class MyData
		Inherits DTOReport
		Public Property PK_Aluno As Integer
		Public Property Config As PrePrintDTO
		Public Property FinalStream As List(Of IO.Stream)
	End Class

	Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S23")
		ButtonToolTip = "Registo biográfico do secundário (cursos científico-tecnológicos)"
		SetActionToPrintClick(AddressOf Print)
	End Sub

	''' <summary>
	''' Print(send) overwrites this, and publishing sets it back to True, so a later button click
	''' sends again.
	''' </summary>
	Dim _send As Boolean = True
	Dim _pdf As Byte()

	''' <summary>
	''' Builds a new dictionary on each read with every ReportDataNeeded value set to False except
	''' Aluno, so the caller knows this report needs a selected student.
	''' </summary>
	Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim _ret As New Dictionary(Of ReportDataNeeded, Boolean)
			For Each _itm In [Enum].GetValues(GetType(ReportDataNeeded))
				_ret(CType(_itm, ReportDataNeeded)) = False
			Next
			_ret(ReportDataNeeded.Aluno) = True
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


	''' <summary>
	''' Announces the click on the bus, then opens the pre-print dialog with blank-with-subjects,
	''' enrolment observations and external exams as options. StartPrinting runs only when the
	''' dialog calls back.
	''' </summary>
	Private Sub Print()
		Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
		PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.RegistoEmBrancoComDisciplinas, PrePrint.Opcao.ComObservacoesMatricula, PrePrint.Opcao.IncluirExamesExternos)
	End Sub

	''' <summary>
	''' Audit context that StartPrinting captures before any page is built and that SaveRGPDLog
	''' reads afterwards. _idAlunoIdMatricula is recreated on each run, so entries from an earlier
	''' click are not logged again.
	''' </summary>
	Dim _entUtilizador As RGPD_LOG_Entidade
	Dim _ip As String
	Dim _vista As String
	Dim _idAlunoIdMatricula As List(Of IdsAlunoMatricula)

	Private Sub StartPrinting(data As PrePrintDTO)
		Dim _data As New MyData With {.Config = data, .PK_Aluno = SessionHelper.GetFromSession.Report.FK_Aluno}

		' A single-student run needs a student in the session report, and an all-students run
		' needs a class. If either is missing, a warning is shown and nothing is printed, with the
		' audit fields left as they were.
		If Not _data.Config.TodosAlunos AndAlso _data.PK_Aluno = 0 Then
			MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
			Exit Sub
		End If
		If _data.Config.TodosAlunos AndAlso _data.MySession.Report.FK_Turma = 0 Then
			MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
			Exit Sub
		End If

		_entUtilizador = RGPD_Helper.GetEntidadeUtilizador
		_ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
		_vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
		_idAlunoIdMatricula = New List(Of IdsAlunoMatricula)

		' Pages for all students are added first, and the whole set is then published once. The
		' new PrePrintDTO forwards only the chosen format and extension.
		PrintAsASync(_data)
		_pdf = PublishWithFileName(_send, New PrePrintDTO With {.Formato = _data.Config.Formato, .Extensao = _data.Config.Extensao}, NomeReduzidoRelatorio)
		_send = True

		' Logging runs after publishing, so it covers exactly the students whose identity
		' PreencheIdent filled in.
		SaveRGPDLog(_idAlunoIdMatricula)
	End Sub

	Private Sub PrintAsASync(data As MyData)

		If data.Config.TodosAlunos Then
			Dim s As New InovarServices.EnsinoBasico.TurmaService
			For Each aluno In s.DaListaAlunosTurma(data.MySession.Report.FK_Turma)
				data.PK_Aluno = aluno.FK_Aluno
				GerarMapa(data)
			Next
		Else
			Dim lst = data.MySession.Report.Matriculas
			' With no enrolments listed, the selected student is added under key 0 so the loop
			' below still prints that one student.
			If lst.Count = 0 Then
				lst(0) = data.PK_Aluno
			End If
			For Each kvp In lst.Where(Function(x) x.Value > 0)
				data.PK_Aluno = kvp.Value
				GerarMapa(data)
			Next

		End If
	End Sub

	''' <summary>
	''' Fills the identity, birthplace and guardian fields of the header row and records the student
	''' and guardian for the audit log. The identity document is chosen by precedence: another
	''' document first (its type set to 1 when it is 0), then BI, then Cedula, then passport. If
	''' none is present, the field stays empty.
	''' </summary>
	Private Function PreencheIdent(idAluno As Integer, item As Formula) As Formula
		Dim aluno = New IdentAluno(idAluno)
		Dim u = New GLOBAL_.UtilService
		Dim tipoidentforDev = u.DaTipoIdentificacao(False)

		Dim _docIdent As String = String.Empty
		If Not String.IsNullOrEmpty(aluno.OutroDocIdent) Then
			If aluno.Id_TipoDocIdent = 0 Then aluno.Id_TipoDocIdent = 1
			_docIdent = aluno.OutroDocIdent
		ElseIf aluno.BiHasValue Then
			_docIdent = aluno.Bi
		ElseIf Not String.IsNullOrEmpty(aluno.Cedula) Then
			_docIdent = aluno.Cedula
		ElseIf Not String.IsNullOrEmpty(aluno.Passaporte) Then
			_docIdent = aluno.Passaporte
		End If

		item.Aluno_CC = _docIdent
		item.Aluno_Nome = aluno.Nome
		item.Aluno_Processo = aluno.NumeroProcesso
		item.Aluno_PaiNome = aluno.Pai
		item.Aluno_MaeNome = aluno.Mae
		item.Aluno_PaiContacto = aluno.Telemovel_Pai
		item.Aluno_MaeContacto = aluno.Telemovel_Mae
		item.Aluno_DataNascimento = If(aluno.NascimentoHasValue, aluno.Nascimento.To_ddmmyyyy_ZeroPadded, String.Empty)
		' The birthplace id, or 0 when it cannot be read as an integer, gives a parish code. Its
		' first four characters serve as the municipality code: for a code "ABCDEF", the
		' municipality is looked up with "ABCD".
		Dim _farg As String = u.DaCodFreguesia(u.TryGetValue(Of Integer)(aluno.Id_Naturalidade, 0))
		Dim _cod1 As String = Mid(_farg, 1, 4)
		Dim resf As DALMISI.Freguesias_Misi = u.DaFreguesia(_farg)
		Dim resc As DALMISI.Concelhos_Misi = u.DaConcelho(_cod1)
		item.Aluno_NaturFreguesia = resf.Freguesia
		item.Aluno_NaturConcelho = resc.Concelho

		Dim user As New InovarServices.EnsinoBasico.MatriculaService
		Dim enc As DTOEncEducacao = user.DaMaxEncarregadoEducacao(aluno.Pk_IdentAluno, InovarServices.EnsinoBasico.NivelEnsino.Secundario)
		item.EE_Nome = enc.Nome
		' Joins residence, locality and postcode (as CP4-CP3) with single spaces. Empty parts
		' still leave their spaces and the hyphen.
		item.EE_Residencia = enc.Residencia & " " & enc.Localidade & " " & enc.CP4 & "-" & enc.CP3
		item.EE_Tlf = enc.Telefone
		item.EE_Tlmvl = enc.Telemovel

		' The last flag is True when the guardian's Tipo equals 9. SaveRGPDLog reads it back as
		' IsEncEduProprio.
		_idAlunoIdMatricula.Add(New IdsAlunoMatricula(aluno.Pk_IdentAluno, 0, enc.PK_EncarregadoEducacao, enc.Tipo = 9))

		Return item
	End Function

	Private Sub GerarMapa(data As MyData)
		' Either blank option takes precedence over the full record, so the external-exam and
		' enrolment-observation options are then ignored.
		If data.Config.RegistoEmBranco OrElse data.Config.RegistoEmBrancoComDisciplinas Then
			GerarMapa_SemDados(data)
		Else
			GerarMapa_Completo(data)
		End If
	End Sub


	''' <summary>
	''' Plain RegistoEmBranco requests an empty table with no student. The subjects variant passes
	''' the student and the chosen number of pages. The same table is read twice: its first row
	''' fills the header Formula, and every row becomes a subject line. No page is added when the
	''' table yields no rows.
	''' </summary>
	Private Sub GerarMapa_SemDados(data As MyData)
		Dim servOcor As New InovarServices.EnsinoSecundario.ImpressaoRegistoBiograficoService
		Dim _dt As DataTable
		If data.Config.RegistoEmBranco Then
			_dt = servOcor.RegistoBioSecundarioVazio(True, Nothing)
		Else
			_dt = servOcor.RegistoBioSecundarioVazio_ComDisciplinas(data.PK_Aluno, data.Config.RegistoEmBrancoComDisciplinasNumeroPaginas, True, GetDefaultDataTable)
		End If

		Dim lItems = _dt.ToTypedList(Of Formula)()
		Dim lDisciplinas = _dt.ToTypedList(Of Relatorios.Alunos.S23a.Formula.Disciplina)()

		If lItems.Any Then
			Dim item = lItems.FirstOrDefault
			If data.Config.RegistoEmBrancoComDisciplinas Then
				UpdateCurso(item, _dt)
			End If
			item = PreencheIdent(data.PK_Aluno, item)
			item.Disciplinas = lDisciplinas
			Imprime(item, data)
		End If
	End Sub


	''' <summary>
	''' Requests the student's full record table in GetDefaultDataTable's layout, including external
	''' exams when that option is set. With no rows, no page is added.
	''' </summary>
	Private Sub GerarMapa_Completo(data As MyData)
		Dim _docIdent As New List(Of String)

		Dim servOcor As New InovarServices.EnsinoSecundario.ImpressaoRegistoBiograficoService
		Dim _dt As DataTable = servOcor.RegistoBioSecundario(data.PK_Aluno, 8, True, data.Config.IncluirExamesExternos, GetDefaultDataTable, Nothing)

		Dim lItems = _dt.ToTypedList(Of Formula)()
		Dim lDisciplinas = _dt.ToTypedList(Of Relatorios.Alunos.S23a.Formula.Disciplina)()

		If lItems.Any Then
			Dim item = lItems.FirstOrDefault
			item = PreencheIdent(data.PK_Aluno, item)

			Dim _habSec As New HabilitacoesSecundario(HabilitacoesSecundario.Columns.Fk_Aluno, data.PK_Aluno)

			' A zero average prints as an empty cell rather than "0". For example, MediaSemEF 0
			' gives "", while any other value prints in its ToString form.
			item.Conclusao_acesso = If(_habSec.MediaDeAcessoSemEF = 0, "", _habSec.MediaDeAcessoSemEF.ToString)
			item.Conclusao_cfc = If(_habSec.MediaSemEF = 0, "", _habSec.MediaSemEF.ToString)
			item.Conclusao_mcd = If(_habSec.Media = 0, "", _habSec.Media.ToString)
			item.Conclusao_pat = _habSec.Pat

			UpdateCurso(item, _dt)

			Dim matServ As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
			' The enrolment ids come from the PK_Matricula columns of the same table, so the
			' observations cover every enrolment the record lists.
			If data.Config.ComObservacoesMatricula Then
				Dim lMatriculas = DaIdsMatricula(_dt)
				item.Observacoes_OcorrenciasDiversas = matServ.DaObservacoesMatricula(lMatriculas)
			End If

			'ENVIAR DATA DE TRANSFERENCIA SE TIVER SIDO TRANSFERIDO------------------------------------
			Dim situacaoTransfAluno = matServ.DaSituacaoAlunoSeTransferido(data.PK_Aluno, data.MySession.AnoLectivo.Inteiro)
			' A PK_MatriculaTransferida of 0 means no transfer was found for the session's school
			' year, and the transfer fields are left untouched.
			If situacaoTransfAluno.PK_MatriculaTransferida <> 0 Then
				item.Transferencia_Escola = situacaoTransfAluno.NomeEscola
				item.Transferencia_Data = Utils.CDateToStr(situacaoTransfAluno.DataSituacao, "__-__-____")
			End If


			item.Disciplinas = lDisciplinas

			' FCT hours and grades for each year are filled only when a record exists for this
			' student's HabilitacoesSecundario key. Otherwise those fields keep the values the
			' table gave them.
			Dim FctServ As New Fct(Fct.Columns.Fk_HabilitacoesSecundario, _habSec.Pk_HabilitacoesSecundario)
			If Not FctServ.IsNew Then

				item.FCTNumHoras10 = FctServ.Horas10.ToString
				item.FCTNumHoras11 = FctServ.Horas11.ToString
				item.FCTNumHoras12 = FctServ.Horas12.ToString

				item.FCTClassFinal10 = FctServ.FCT10.ToString
				item.FCTClassFinal11 = FctServ.FCT11.ToString
				item.FCTClassFinal12 = FctServ.FCT12.ToString
				item.FCTCFD = FctServ.FinalFCT.ToString

			End If


			Imprime(item, data)
		End If
	End Sub


	''' <summary>
	''' Renders one student's data as a page of the shared output in the chosen format. The report
	''' object is disposed as soon as its page is added, and a Nothing item adds no page.
	''' </summary>
	Private Sub Imprime(dados As Formula, data As MyData)
		If dados IsNot Nothing Then
			Using rpt As New Relatorios.Alunos.S23a.Relatorio("S23a")
				rpt.SetToReport(dados)
				AddPage(rpt, data.Config.Formato, False)
			End Using
		End If
	End Sub


	''' <summary>
	''' Supplies GerarMapa_Completo with the enrolment ids for the observations lookup. A Nothing
	''' table gives an empty list.
	''' </summary>
	Private Function DaIdsMatricula(dt As DataTable) As List(Of Integer)
		Dim ret As New List(Of Integer)
		If dt IsNot Nothing Then
			' PK_Matricula1 to 9 are read, matching the default table.
			' Columns absent from the table are skipped. Each column adds its distinct ids, so an
			' id present in several columns appears more than once.
			For i = 1 To 9
				If dt.Columns.Contains("PK_Matricula" & i) Then
					ret.AddRange(dt.Distinct(Of Integer)("PK_Matricula" & i))
				End If
			Next
		End If
		Return ret
	End Function

	''' <summary>
	''' Every row must have ano1_curso to ano9_curso and the matching _portaria columns, as
	''' GetDefaultDataTable defines; DataTable name lookup ignores case, so the "_Curso" columns
	''' match. Each row is scanned from year 9 down and stops at the first non-empty course. Later
	''' rows overwrite earlier ones, so the result comes from the last row that has any course, at
	''' its highest year. For example, a row with ano9 to ano3 empty and ano2_curso set gives the
	''' year-2 course and portaria.
	''' </summary>
	Private Sub UpdateCurso(item As Relatorios.Alunos.S23a.Formula, dados As DataTable)

		For index As Integer = 0 To dados.Rows.Count - 1

			For i As Integer = 9 To 1 Step -1

				Dim row As DataRow = dados.Rows(index)

				Dim _curso As String = row("ano" & i & "_curso").ToString

				If Not String.IsNullOrEmpty(_curso) Then
					item.NomeCurso = _curso
					item.Portaria = row("ano" & i & "_portaria").ToString
					Exit For
				End If
			Next
		Next
	End Sub


	''' <summary>
	''' Builds the column layout passed to the record services: Disciplina and Componente plus 19
	''' columns for each of nine years, 173 in all. PK_Matricula is typed Integer, TemPAT_PAA
	''' Boolean and every other column String.
	''' </summary>
	Private Function GetDefaultDataTable() As DataTable
		Dim tableCopy As New DataTable
		tableCopy.Columns.Add("Disciplina", GetType(String))
		tableCopy.Columns.Add("Componente", GetType(String))

		For i = 1 To 9
			tableCopy.Columns.Add("ano" & i & "_AnoLetivo", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_Ano", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_Turma", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_Numero", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_1p", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_2p", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_3p", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_1f", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_2f", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_cif", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_cfd", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_faltas", GetType(String))
			tableCopy.Columns.Add("Ano" & i & "_SituacaoFinalAluno", GetType(String))
			tableCopy.Columns.Add("PK_Matricula" & i, GetType(Integer))
			tableCopy.Columns.Add("ano" & i & "_Escola", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_PAT_PAA", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_Curso", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_Portaria", GetType(String))
			tableCopy.Columns.Add("ano" & i & "_TemPAT_PAA", GetType(Boolean))
		Next
		tableCopy.AcceptChanges()
		Return tableCopy
	End Function

	''' <summary>
	''' Writes nothing when no student was printed. The changed-field dictionary lists birth date
	''' and identity document for the student, and address and contacts for the guardian. Because it
	''' has no Matricula entry, that argument is always False here, while the guardian argument is
	''' True. The own-guardian flag is set when any printed student has one.
	''' </summary>
	Private Sub SaveRGPDLog(idAlunoIdMatricula As List(Of IdsAlunoMatricula))
		If idAlunoIdMatricula.HasItems Then
			Dim editados As New Dictionary(Of InovarServices.RGPD_Helper.TipoEntidadeRGPD, List(Of String))
			editados(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Aluno) = (New String() {"Data nascimento", "Doc. Ident"}).ToList
			editados(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EncEducacao) = (New String() {"Morada", "Contactos"}).ToList

			InovarServices.RGPD_Helper.SaveRGPDLogAlunosMatriculas(idAlunoIdMatricula, True,
																	editados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.Matricula),
																	False, False,
																	editados.ContainsKey(InovarServices.RGPD_Helper.TipoEntidadeRGPD.EncEducacao),
																	idAlunoIdMatricula.Any(Function(x) x.IsEncEduProprio),
																	_ip, "LandaRia", _vista, _entUtilizador, editados)
		End If
	End Sub

End Class
