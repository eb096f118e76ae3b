' Builds a per-student assessment record for secondary-level classes, covering the last evaluation
' period including exams, and publishes it as PDF or another chosen document type. The interactive
' Print reads school and session data, then either opens an options dialog or, when called from
' email communications, goes straight to PDF. PrintComunicacoes takes the session and application
' from a DTOReport instead. Both paths reach the id-based Imprime, which stores the options in
' fields; PrintReport then calls ImprimeMapa once per class and student to add pages, and AbreDoc
' publishes them and writes the RGPD log. SetDadosRGPD must run first because it creates the
' guardian list that each page appends to.
Imports Telerik.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALIDENT
Imports InovarDal.DALENSINOBASICO
Imports Relatorios.Alunos
Imports InovarServices.RGPD_Helper
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.Semestres.Relatorios
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.Semestres
Imports InovarMais.Core.Extensions.Data
Imports i9.Services.AtividadesExtra.Services
Public Class S15Ex
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

    Private _mysession As SessionHelper
    Private _myApp As ApplicationHelper
    ''' <summary>
    ''' Passed to PublishWithFileName in AbreDoc; Print(send) and PrintComunicacoes overwrite it
    ''' before printing.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' One guardian is added per printed page; SetDadosRGPD replaces it with a new list and
    ''' SaveRGPDLog reads it after publishing.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' Classes to loop over in PrintReport; an empty dictionary means only _FK_Turma is printed.
    ''' </summary>
    Private _turmas As Dictionary(Of Integer, String)
    Private _FK_Aluno As Integer
    Private _FK_Matricula As Integer
    Private _FK_Turma As Integer
    Private _TotalAulasFaltasPorPeriodo As Boolean
    Private _anoLectivo As String
    Private _anoLectivoInteiro As Integer
    Private _logotiposRelatoriosDataTable As DataTable
    Private _nomeEscolaImpressao As String
    Private _moradaEscola As String
    Private _codigoPostalEscola As String
    Private _telefoneEscola As String
    Private _faxEscola As String
    Private _emailEscola As String
    ''' <summary>
    ''' Whether lesson counts come from lesson summaries; PrintReport overwrites it for each class
    ''' in a multi-class run.
    ''' </summary>
    Private utilizaSumarios As Boolean
    Private _periodo As Integer
    Private _todosAlunos As Boolean
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _extensao As String
    ''' <summary>
    ''' False marks a non-interactive run: printing is synchronous and AbreDoc hides the warning
    ''' message.
    ''' </summary>
    Private _showWarning As Boolean
    Private _comAnulacoes As Boolean
    Private _folhaEmBrancoSeparar As Boolean
    ''' <summary>
    ''' The key is used as the enrolment id and the value as the student id when pages are printed
    ''' for selected students.
    ''' </summary>
    Private _matriculasAlunosSelecionados As Dictionary(Of Integer, Integer)
    Private _comMorada As Boolean
    Private _listaDatasPeriodos As List(Of Date)
    ''' <summary>
    ''' Holds the output of the last AbreDoc; PrintComunicacoes clears it before a new run.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S15Ex")
        ButtonToolTip = "Registo de avaliação do último período (inclui exames)"
        ' A button click goes to the parameterless Print, which keeps the current _send value.
        setactiontoprintclick(AddressOf Print)

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag, then runs the normal interactive flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundario}
        End Get
    End Property
    ''' <summary>
    ''' Every enum value first gets False so the dictionary has a key for each; only the four needed
    ''' inputs are then switched on.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each opt As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(opt) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Aluno) = True
            d(ReportDataNeeded.Turmas) = True
            d(ReportDataNeeded.TodasSituacoes) = True
            Return d
        End Get
    End Property

    Private Sub Print()
        _mysession = SessionHelper.GetFromSession()
        _myApp = ApplicationHelper.GetFromApplication()
        _TotalAulasFaltasPorPeriodo = _myApp.Config.TotalAulasFaltasPorPeriodo
        _anoLectivo = _mysession.AnoLectivo.Texto
        _anoLectivoInteiro = _mysession.AnoLectivo.Inteiro
        _logotiposRelatoriosDataTable = _myApp.Logo
        _nomeEscolaImpressao = _myApp.Escola.NomeImpressao
        _moradaEscola = _myApp.Escola.Morada
        _codigoPostalEscola = _myApp.Escola.CodigoPostal
        _telefoneEscola = _myApp.Escola.Telefone
        _faxEscola = _myApp.Escola.Fax
        _emailEscola = _myApp.Escola.Email
        ' Also resets the guardian list, so it must happen before any page is built.
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador)

        ' Only the email path passes this value on; in the dialog path Imprime recomputes it,
        ' because showWarning keeps its default of True there.
        Dim usaSumarios = SessionHelper.GetFromSession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_mysession.Report.FK_Turma)

        ' Email runs skip the dialog: they use the session's current period and PDF format, and
        ' showWarning False makes printing synchronous.
        If ReportingHelper.From_Comunicacoes_Email Then
            Imprime(SessionHelper.GetFromSession.AnoLectivo.Periodo, False, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", False, False, False, usaSumarios)
        Else
            ' Needs either a single class or a class list in the session report data before the
            ' dialog is shown.
            If _mysession.Report.FK_Turma = 0 AndAlso _mysession.Report.Turmas.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If
            ' The handler receives the period, scope, format and layout options chosen in the
            ' dialog; ids and classes are then taken from the session.
            Dim dlg As New JEscolhe_Periodo_TodosAlunos_PDFouDOC_ComAnulacoes(False) : AddHandler dlg.SelecionouOpcoes, AddressOf Imprime : dlg.ShowDialog()
        End If

    End Sub
    Private Sub Imprime(periodo As Integer, todosAlunos As Boolean, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String, comAnulacoes As Boolean, folhaEmBrancoSeparar As Boolean, Optional showWarning As Boolean = True, Optional usaSumarios As Boolean = False, Optional comMorada As Boolean = True)
        Dim h = _mysession.Report
        Imprime(h.FK_Aluno, h.FK_Matricula, h.FK_Turma, h.Turmas, periodo, todosAlunos, tipo, extensao, comAnulacoes, folhaEmBrancoSeparar, showWarning, usaSumarios, comMorada)
    End Sub
    Private Sub Imprime(idAluno As Integer, idMatricula As Integer, idTurma As Integer, turmas As Dictionary(Of Integer, String), periodo As Integer, todosAlunos As Boolean, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String, comAnulacoes As Boolean, folhaEmBrancoSeparar As Boolean, Optional showWarning As Boolean = True, Optional usaSumarios As Boolean = False, Optional comMorada As Boolean = True)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' When the student or enrolment id is zero, nothing is printed, even when all students are
        ' requested. A warning is shown only when showWarning is on.
        If UiExtensions.IsIn(0, idAluno, idMatricula) Then
            If showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
        Else
            Dim myS = SessionHelper.GetFromSession()
            _turmas = turmas
            _FK_Aluno = idAluno
            _FK_Matricula = idMatricula
            _FK_Turma = idTurma
            _periodo = periodo
            _todosAlunos = todosAlunos
            _tipo = tipo
            _extensao = extensao
            _showWarning = showWarning
            _comAnulacoes = comAnulacoes
            _folhaEmBrancoSeparar = folhaEmBrancoSeparar
            ' The student selection always comes from the session, including on the
            ' PrintComunicacoes path.
            _matriculasAlunosSelecionados = myS.Report.Matriculas
            _comMorada = comMorada
            _listaDatasPeriodos = UtilsNewLayout.DaListaDatasPeriodos()
            ' Non-interactive callers supply the summaries setting; otherwise it is read for the
            ' chosen class.
            If showWarning = False Then
                utilizaSumarios = usaSumarios
            Else
                utilizaSumarios = myS.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_FK_Turma)
            End If
            ' Running synchronously lets _pdf be set before the call returns, which callers
            ' reading PDF depend on.
            If showWarning = False Then
                PrintReport()
                AbreDoc()
                Return
            End If

            ' Interactive runs build pages in a background task and publish in AbreDoc when the
            ' task completes.
            Call New ASyncTask(300).Run(AddressOf PrintReport, AddressOf AbreDoc)
        End If

    End Sub
    Private Sub PrintReport()
        ' When a list of classes is given, each class is printed in turn, with its own
        ' lesson-count setting. Otherwise only the single session class is used.
        If _turmas.Count > 0 Then
            For Each s In _turmas
                ' Each class has its own summaries setting, so the field is reassigned before that
                ' class's pages are built.
                utilizaSumarios = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(s.Key)
                If _todosAlunos Then
                    ' All students of the class are printed in name order, each with the enrolment
                    ' taken from the class list.
                    For Each al As DTOAlunoDaTurmaEDisciplina In New TurmaServiceNovoLayout().DaListaAlunosTurma(s.Key, False).OrderBy(Function(x) x.NomeAluno)
                        ImprimeMapa(al.PK_Aluno, al.FK_Matricula, s.Key, _periodo, _tipo, _comAnulacoes, utilizaSumarios, _listaDatasPeriodos)
                    Next
                Else
                    ' Without a selection, the single session student is paired with each class id
                    ' in turn. For example, with two classes and no selection, two pages are built
                    ' for the same student.
                    If _matriculasAlunosSelecionados IsNot Nothing AndAlso _matriculasAlunosSelecionados.Any Then
                        For Each selected In _matriculasAlunosSelecionados
                            ImprimeMapa(selected.Value, selected.Key, s.Key, _periodo, _tipo, _comAnulacoes, utilizaSumarios, _listaDatasPeriodos)
                        Next
                    Else
                        ImprimeMapa(_FK_Aluno, _FK_Matricula, s.Key, _periodo, _tipo, _comAnulacoes, utilizaSumarios, _listaDatasPeriodos)
                    End If
                End If
            Next
        Else
            If _todosAlunos Then
                ' Single-class run: every student of _FK_Turma, ordered by name.
                For Each al As DTOAlunoDaTurmaEDisciplina In New TurmaServiceNovoLayout().DaListaAlunosTurma(_FK_Turma, False).OrderBy(Function(x) x.NomeAluno)
                    ImprimeMapa(al.PK_Aluno, al.FK_Matricula, _FK_Turma, _periodo, _tipo, _comAnulacoes, utilizaSumarios, _listaDatasPeriodos)
                Next
            Else
                ImprimeMapa(_FK_Aluno, _FK_Matricula, _FK_Turma, _periodo, _tipo, _comAnulacoes, utilizaSumarios, _listaDatasPeriodos)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs once after all pages exist, so publishing and logging cover the whole batch.
    ''' </summary>
    Private Sub AbreDoc()
        If Not _showWarning Then HideWarningMessage()
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, _folhaEmBrancoSeparar)
        SaveRGPDLog(_encEdus)
    End Sub
    ''' <summary>
    ''' Builds one report page for one student, enrolment and class and adds it to the pending
    ''' pages.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, periodo As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, comAnulacoes As Boolean, utilizaSumarios As Boolean, listaDatasPeriodos As List(Of Date))

        Dim SERVtur As New TurmaServiceNovoLayout
        Dim niveisTurma = SERVtur.VerificaAnoTurmaPelaTurma(pkTurma)
        Dim cicloEnsino = SERVtur.DaNivelEnsinoTurma(pkTurma)
        Dim cursoTurma As DTOCursoTurma = New CurriculosService().DaCursoDaTurma(pkTurma)
        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, periodo)
        Dim momento = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
        ' Default short label for the period; it is replaced only in the semester branch.
        Dim periodoAbrev = "3.ºP"

        Dim dAux As Date
        Dim dTAux As Date

        Dim dtS15 As New DataTable
        ' Schools that use semesters and have a last assessment moment take data from the semester
        ' service. The period id, name, label and date range then come from that moment instead of
        ' the chosen period.
        If Vars.SingularCases.EscolaUsaSemestres(_anoLectivoInteiro) AndAlso momento IsNot Nothing Then
            dtS15 = New InovarServices.Semestres.Relatorios.S15ex().Imprimir(pkTurma, pkMatricula, utilizaSumarios, comAnulacoes, True)
            periodo = momento.Id
            nomePeriodo = SemestresReportsHelper.GetNomeMomento(momento.Id)
            periodoAbrev = momento.DesignacaoCurta
            dAux = momento.Inicio
            dTAux = momento.Fim
        Else
            ' Other schools use the start and end dates of the chosen period, built from the
            ' period date list.
            Dim datasPeriodo = Helper.BuildDatasPeriodos(periodo, listaDatasPeriodos, True)

            dAux = datasPeriodo.DataInicio
            dTAux = datasPeriodo.DataTermo

            dtS15 = New InovarServices.EnsinoSecundario.ImpressoesService().ImprimirMapa015Ex(pkTurma, pkMatricula, periodo, utilizaSumarios, comAnulacoes, True)
        End If

        ' Adds the student's extracurricular activity evaluation for the date range into dtS15,
        ' using the given column names.
        i9.Services.AtividadesExtra.Services.ConsultaService.GetAvaliacaoParaReports(dtS15, pkAluno, _anoLectivoInteiro, periodo, dAux, dTAux, True, "Disciplina", "SinteseDescritiva", "Avaliacao_Qualitativa", "F_Justificadas", "F_InJustificadas", "F_Total")


        Dim SERVt As New InovarServices.EnsinoBasico.TurmaService
        Dim SERVu As New InovarServices.EnsinoBasico.UtilService



        Dim transita2 As String = ""
        Dim mostraTransita2 As Boolean = False

        ' True when the course's internal code is in this fixed list; it only controls the
        ' Imprimir3Logotipos option of the report.
        Dim imprime3logotipos = cursoTurma.CodigoInterno.IsIn(204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 387, 388, 478, 479, 488, 489, 490, 491, 492, 493, 494, 495, 496, 497, 498, 499, 500, 501, 502, 503, 504, 505, 506, 507, 508, 509, 510, 623, 624, 629, 659)

        ' Looks up the evaluation record for this enrolment in this class. If one exists, its
        ' Avaliacao text is used as the transition result; otherwise it stays empty.
        Dim a2 = InovarDal.DALENSINOBASICO.DB.Select().From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of AvaliacaoMatriculaTurma)()
        If a2 IsNot Nothing Then transita2 = New AvaliacaoMatricula(a2.Fk_AvaliacaoMatricula).Avaliacao

        Dim au As DTOAlunoIdentSimples = New GLOBAL_.AlunoService().GetIdentificacaoSimples(pkAluno)
        Dim m As New Matricula(pkMatricula)
        Dim t As New Turma(pkTurma)

        Dim anoEscolar = New NomeAnoEscolar(m.Fk_AnoNaTurma)
        ' The level name from Fk_Nivel is shown unless the class is basic or preschool, in which
        ' case "--" is printed.
        Dim anoEscolar2 = New NomeAnoEscolar(m.Fk_Nivel)

        Dim nomeAno As String = anoEscolar.Designacao
        Dim nomeTurma As String = t.Designacao

        Dim encEduc As String = ""
        Dim moradaEncEduc As String = ""
        Dim localidadeEncEduc As String = ""
        Dim CodPostal As String = ""

        Dim encEdu = New MatriculaService().DaDadosEncarregadoEducacao(m.Fk_EncarregadoEducacao)
        encEduc = encEdu.Nome
        moradaEncEduc = encEdu.Residencia
        ' Postal line format is CP4-CP3 Localidade; for example CP4 "4700", CP3 "123", Localidade
        ' "Braga" gives "4700-123 Braga". localidadeEncEduc stays empty because the locality is
        ' already part of this line.
        CodPostal = encEdu.CP4 & "-" & encEdu.CP3 & " " & encEdu.Localidade
        ' Recorded for each page so the RGPD log lists every guardian whose data was printed.
        _encEdus.Add(encEdu)

        Dim alineas As String = ""

        ' Uses the first row's Alinea column (empty if the column is missing or there are no
        ' rows), then appends the fixed legend of result abbreviations.
        If dtS15.Rows.Count > 0 Then alineas = dtS15.Rows(0).Try(Of String)("Alinea", "")
        alineas &= " SP - Situação Pendente; NP - Não Progride; NA - Não Aprovado; A - Aprovado; P - Progride; AE - Admitido Exame"
        ' Uses the period after any semester override, so it matches the moment shown on the page.
        Dim es = New ProfessorService().DaEquipaPedagogicaSinteses(m.Pk_Matricula, periodo)
        Dim rel As New Global.Relatorios.Alunos.S15(New Global.Relatorios.Alunos.S15.Construtor With {.IDRelatorio = NomeReduzidoRelatorio, .EncEducacao = encEduc, .Morada = moradaEncEduc, .Localidade = localidadeEncEduc, .Momento = periodoAbrev, .CodPostal = CodPostal, .CicloEnsino = cicloEnsino, .AnoLetivo = _anoLectivo, .Periodo = nomePeriodo, .Ano = SERVt.DaNomeAnoTurma(pkTurma), .Turma = SERVt.DaDesignacaoTurma(pkTurma), .NomeAluno = au.Nome, .NumProcesso = CStr(au.Processo), .Nivel = If(niveisTurma(NivelEnsino.Basico) OrElse niveisTurma(NivelEnsino.EducPreEscolar), "--", anoEscolar2.Designacao), .MedidasApoio = es.MedidasApoio, .TituloDocente = "O(A) Diretor(a) de Turma", .ApreciacaoGlobal = es.ApreciacaoGlobal, .Alineas = alineas, .Transita = transita2, .MostraTransita = True, .RelatorioS015X = True, .Imprimir3Logotipos = imprime3logotipos, .MostraMorada = _comMorada})
        rel.AddSource(dtS15)
        rel.SetToReport()
        ' Pages accumulate on the button until PublishWithFileName runs in AbreDoc.
        Call AddPage(rel, tipo, False)
        ' The report has already consumed the table, so it can be released.
        dtS15.Dispose()
    End Sub
    Private Sub SetDadosRGPD(entidadeUser As RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}")
        ' A new list per run, so guardians from earlier runs are not logged again.
        _encEdus = New List(Of DTOEncEducacao)
    End Sub
    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Logs each collected guardian as an EncEducador entity, with "Morada" as the only
        ' accessed field.
        RGPD_SaveLog(GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.EncEducador), {"Morada"}.ToList())
    End Sub
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Pages and output from a previous use of this object are cleared first.
        Me.ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        _myApp = dtoR.MyApp
        _TotalAulasFaltasPorPeriodo = _myApp.Config.TotalAulasFaltasPorPeriodo
        _anoLectivo = _mysession.AnoLectivo.Texto
        _anoLectivoInteiro = _mysession.AnoLectivo.Inteiro
        _logotiposRelatoriosDataTable = _myApp.Logo
        _nomeEscolaImpressao = _myApp.Escola.NomeImpressao
        _moradaEscola = _myApp.Escola.Morada
        _codigoPostalEscola = _myApp.Escola.CodigoPostal
        _telefoneEscola = _myApp.Escola.Telefone
        _faxEscola = _myApp.Escola.Fax
        _emailEscola = _myApp.Escola.Email
        SetDadosRGPD(dtoR.GetEntidadeUtilizador)
        Dim usaSumarios = dtoR.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(idTurma)
        Imprime(idAluno, idMatricula, idTurma, New Dictionary(Of Integer, String), dtoR.PrePrintConfis.Periodo, False, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", False, False, False, usaSumarios)
    End Sub
End Class
