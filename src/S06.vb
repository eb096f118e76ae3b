' Prints the S06 document for the secondary students chosen in a JConfigTermos dialog, adding one
' Telerik report per enrolment to a single PDF. Print opens the dialog, and its AlunosEscolhidos
' callback, PrintFrom, copies school details and the session's student list into fields. PrintFrom
' then runs Imprime on an ASyncTask with abreDoc as the completion step. Imprime calls
' ImprimeMapa006 per enrolment, which fills Formula rows and adds the report with AddPage, and
' abreDoc finally delivers the collected output. The fields are shared with the background task,
' so PrintFrom must fill them before the task starts.
Imports DL54
Imports Gizmox.WebGUI.Common
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoSecundario
Imports InovarServices.GLOBAL_
Imports Relatorios.Alunos
Imports Relatorios.Alunos.SEC006
Imports Telerik.Reporting

Public Class S06
	Inherits ButtonTelerik
	Implements IAmReportButton

#Region "Variables"

	''' <summary>
	''' Passed to PublishWithFileName in abreDoc; a click goes through the private Print, which
	''' leaves this value as it was.
	''' </summary>
	Private _send As Boolean = True
	Private _pdf As Byte()
	''' <summary>
	''' Enrolment-keyed subject lists loaded in PrintFrom; Imprime skips any entry whose list is
	''' empty.
	''' </summary>
	Private lAlunos As New Dictionary(Of DTOAlunosTurma, List(Of DTODisciplinaImpressaoS6))
	Private dtLogos As New DataTable
	''' <summary>
	''' School details copied in PrintFrom before the background task starts; of these, tipoOrgao,
	''' tipoadmin and anolectivo are read by ImprimeMapa006.
	''' </summary>
	Private nomeEscola As String
	Private tipoOrgao As String
	Private tipoadmin As String
	Private moradaEscola As String
	Private telefone As String
	Private fax As String
	Private email As String
	Private anolectivo As String
	''' <summary>
	''' Chosen in the dialog and applied to every report through SetMostraData.
	''' </summary>
	Private mostraData As Boolean

#End Region

#Region "Métodos públicos"

	Public Sub New()
		ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S06")
		ButtonToolTip = "Termos"
		SetActionToPrintClick(AddressOf Print)
	End Sub

#End Region

#Region "Implementação IAmReportButton"

	Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
		Get
			Return _pdf
		End Get
	End Property

	Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
		Get
			Return Me.ButtonToolTip
		End Get
	End Property

	Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
		Get
			Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
		End Get
	End Property

	Public Sub Print(send As Boolean) Implements IAmReportButton.Print
		_send = send

		Dim formConfig = New JConfigTermos

		Dim _sessionHelper = SessionHelper.GetFromSession

		' The dialog is filled from the session's class and student, and on confirmation it calls
		' PrintFrom with the date and signature choices.
		formConfig.PopulateForm(_sessionHelper.Report.FK_Turma, _sessionHelper.Report.FK_Aluno)
		formConfig.AlunosEscolhidos = AddressOf PrintFrom

		formConfig.ShowDialog()
	End Sub

	Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
		Get
			Return {NivelEnsino.Secundario}
		End Get
	End Property

	Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
		Get
			Dim res = New Dictionary(Of ReportDataNeeded, Boolean)

			For Each x In [Enum].GetValues(GetType(ReportDataNeeded))
				res(x) = False
			Next

			' Only the class is required from the session, so Aluno stays False here.
			res(ReportDataNeeded.Turma) = True

			Return res
		End Get
	End Property

	Private Sub Print()
		Dim formConfig = New JConfigTermos

		Dim _sessionHelper = SessionHelper.GetFromSession

		formConfig.PopulateForm(_sessionHelper.Report.FK_Turma, _sessionHelper.Report.FK_Aluno)
		formConfig.AlunosEscolhidos = AddressOf PrintFrom

		formConfig.ShowDialog()
	End Sub

	Private Sub PrintFrom(_mostraData As Boolean, mostraAssinaturas As Boolean)
		Dim classReport = New DTOReport
		anolectivo = SessionHelper.GetFromSession.AnoLectivo.Texto
		moradaEscola = ApplicationHelper.GetFromApplication.Escola.Morada + " - " + ApplicationHelper.GetFromApplication.Escola.CodigoPostal
		telefone = ApplicationHelper.GetFromApplication.Escola.Telefone
		fax = ApplicationHelper.GetFromApplication.Escola.Fax
		email = ApplicationHelper.GetFromApplication.Escola.Email
		tipoadmin = ApplicationHelper.GetFromApplication.Escola.TipoChefeServicosAdministrativos
		tipoOrgao = ApplicationHelper.GetFromApplication.Escola.TipoOrgaoGestao
		nomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao
		dtLogos = ApplicationHelper.GetFromApplication.Logo


		' The students and their subjects come from the session's report state, not from the
		' dialog's callback arguments.
		lAlunos = classReport.MySession.Report.Reporting_Lista_Alunos_S6
		mostraData = _mostraData

		Dim tarefa = New ASyncTask(300, "", Nothing)
		' Imprime receives mostraAssinaturas as its argument, and abreDoc runs after it completes.
		tarefa.Run(Sub(arg) Imprime(arg), mostraAssinaturas, AddressOf abreDoc)

	End Sub

	Private Sub Imprime(mostraAssinatuas As Boolean)
		For Each aluno In lAlunos
			If aluno.Value.Count = 0 Then
				Continue For
			End If
			' Only the enrolment id and its subjects are passed; the student, qualifications and
			' course are all found again from the enrolment.
			ImprimeMapa006(aluno.Key.FK_Matricula, aluno.Value, mostraAssinatuas)
		Next
	End Sub

	Private Sub abreDoc()
		' Always PDF, whatever format is chosen. Only the bus path returns the bytes, which PDF
		' then hands back.
		_pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", Me.NomeReduzidoRelatorio, False)
	End Sub


	'Thread_proc
	Private Sub ImprimeMapa006(idMatricula As Integer, listaDisciplinas As List(Of DTODisciplinaImpressaoS6), mostraAssinatuas As Boolean)
		Dim _utilService = New InovarServices.EnsinoBasico.UtilService
		Dim _classesService = New EnsinoSecundario.CurriculosService
		Dim _alunoService = New InovarServices.GLOBAL_.AlunoService
		Dim _secundarioService = New SecundarioService

		Dim matriculaAluno = New InovarDal.DALENSINOBASICO.Matricula(idMatricula)

		Dim alunoIdent = New InovarDal.DALIDENT.IdentAluno(matriculaAluno.Fk_Aluno)
		Dim _habilitacoesSecundario = InovarDal.DALIDENT.DB.Select().From(InovarDal.DALIDENT.HabilitacoesSecundario.Schema) _
			.Where(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(matriculaAluno.Fk_Aluno) _
			.And(InovarDal.DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
			.ExecuteAsCollection(Of InovarDal.DALIDENT.HabilitacoesSecundarioCollection)
		' No active qualification record means no page for this student; otherwise the first
		' active one is used.
		If _habilitacoesSecundario.Count = 0 Then
			Return
		End If
		Dim habsec = _habilitacoesSecundario.FirstOrDefault
		Dim _habilitacoes As DTOHabilitacoesSecundario = _alunoService.DaHabilitacoesSecundario(alunoIdent.Pk_IdentAluno, habsec.Fk_Curriculo)
		If _habilitacoes Is Nothing Then
			Return
		End If
		' The course is loaded by the curriculum key taken from the qualification record.
		Dim _curso = New InovarDal.DALENSINOBASICO.Curso(habsec.Fk_Curriculo)
		' True when the course passes neither IsCientificoHumanistico nor the
		' GetCodigosInternosAvaliacaoQualitativa list, and set to False below when PAT is zero; it
		' is the first argument to SetTecnologicoEMedia.
		Dim cursoSemEducacaoFisica As Boolean = Not CodigosCursoSecundario.IsCientificoHumanistico(_curso.Codigo_Interno) AndAlso Not MacauService.GetCodigosInternosAvaliacaoQualitativa.Contains(_curso.Codigo_Interno)
		Dim cursoArtistico As Boolean = CodigosCursoSecundario.IsArtistico(_curso.Codigo_Interno)
		Dim mostraMedia As Boolean = Not _habilitacoes.Nota_MediaComEF = 0 'não imprime media caso não tenha inssuficiente

		Dim cursoSem55 As Boolean = CodigosCursoSecundario.IsCientificoHumanistico(_curso.Codigo_Interno) AndAlso CodigosCursoSecundario.IsDecretoLei55(_curso.Codigo_Interno)
		Dim DRnaturalidade = New InovarServices.EnsinoBasico.AlunoService().Get_DadosMoradaNaturalidade(matriculaAluno.Fk_Aluno)
		Dim tabSaida = New InovarServices.EnsinoSecundario.ImpressoesService().ImprimirMapa006(matriculaAluno.Pk_Matricula, matriculaAluno.Fk_AnoNaTurma, anolectivo, listaDisciplinas)

		Using rep = New Relatorios.Alunos.SEC006.Relatorio("S06")
			Dim strdata As String = ""
			If _habilitacoes IsNot Nothing Then
				' A 1900-01-01 value means no date, both for the diploma here and for DataPAT
				' below, and that field is then left blank.
				If _habilitacoes.Data_Diploma <> "01-01-1900" Then
					strdata = _habilitacoes.Data_Diploma
				End If
			End If
			Dim listadados As List(Of Formula) = tabSaida.ToTypedList(Of Formula)
			' An empty row list returns before AddPage, so this enrolment adds no page.
			If listadados.Count = 0 Then
				Return
			End If
			Dim PAT As Double = _utilService.CDouble(_habilitacoes.PAT)
			Dim classificacaoPAT As String = ""
			' A zero PAT leaves the classification text empty and also clears
			' cursoSemEducacaoFisica.
			If PAT <> 0 Then
				classificacaoPAT = "(" + _utilService.PorExtenso(PAT) + ")"
			End If
			If cursoSemEducacaoFisica AndAlso PAT = 0 Then
				cursoSemEducacaoFisica = False
			End If

			Dim mediaTermo As String = ""
			' Both averages are stated only when NotaMediaSemEF is nonzero and cursoSem55 is
			' False; otherwise the sentence gives Nota_MediaComEF alone.
			If _habilitacoes.NotaMediaSemEF <> 0 AndAlso Not cursoSem55 Then
				mediaTermo = "Em face das classificações na avaliação sumativa obtidas em todas as disciplinas que constituem o Curso do Ensino Secundário, o aluno concluiu-o com média de " & _habilitacoes.NotaMediaSemEF & " (" & _utilService.PorExtenso(_habilitacoes.NotaMediaSemEF) & ") valores sem considerar a disciplina de Educação Física e com média de " & _habilitacoes.Nota_MediaComEF & " (" & _utilService.PorExtenso(_habilitacoes.Nota_MediaComEF) & ") valores com o contributo de Educação Física."
			Else
				mediaTermo = "Em face das classificações na avaliação sumativa obtidas em todas as disciplinas que constituem o Curso do Ensino Secundário, o aluno concluiu-o com média de " & _habilitacoes.Nota_MediaComEF & " (" & _utilService.PorExtenso(_habilitacoes.Nota_MediaComEF) & ") valores."
			End If

			' Every row gets the same student-level values, and Data always comes from the first
			' row of the table built by ImprimirMapa006.
			For Each line As Formula In listadados

				line.Data = tabSaida.Rows(0)("data").ToString
				' Courses accepted by IsArtistico get the artistic heading, and every other course
				' gets the technological one.
				line.Prova = If(cursoArtistico, "PROVA DE APTIDÃO ARTÍSTICA", "PROVA DE APTIDÃO TECNOLÓGICA")
				line.CargoDireccao = tipoOrgao
				line.CargoServicosAdmin = tipoadmin
				line.Concelho = DRnaturalidade.Naturalidade.Concelho
				line.Curso = _curso.Nome.Replace("Curso", "")
				line.DataDiploma = strdata
				line.Distrito = DRnaturalidade.Naturalidade.Distrito
				line.NomeAluno = alunoIdent.Nome
				line.NomeMae = alunoIdent.Mae
				line.NomePai = alunoIdent.Pai
				line.NumProcessAluno = CStr(alunoIdent.NumeroProcesso)

				line.Naturalidade = DRnaturalidade.Naturalidade.NaturalidadePais
				line.MediaFinalCurso = mediaTermo
				line.IdentifPAT = _habilitacoes.Projecto
				If _habilitacoes.DataPAT <> #1/1/1900# Then
					line.DataPAT = _habilitacoes.DataPAT.To_ddmmyyyy_ZeroPadded
				End If
				line.ClassificacaoFinalPAT = classificacaoPAT

			Next

			rep.SetTecnologicoEMedia(cursoSemEducacaoFisica, mostraMedia)
			rep.SetToReport(listadados, mostraAssinatuas)
			rep.SetMostraData(mostraData)

			' The report is added while still open inside the Using block, before it is disposed.
			AddPage(rep)

		End Using

	End Sub

#End Region

End Class
