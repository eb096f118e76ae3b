' Builds the last-period internal assessment report for secondary students as Telerik report
' pages, one page per student, and publishes them as a single document. On the interactive path,
' Print loads school and session data, checks that a class is chosen and opens the pre-print
' dialog; its callback forces period 3 and goes through the Imprime overloads. Those overloads
' copy the dialog options into fields, then run PrintReport, which calls ImprimeMapa once for each
' student to add a page, and AbreDoc, which publishes the pages and logs the guardians whose data
' was shown. PrintComunicacoes reaches the same Imprime overload using session data from the DTO,
' with warnings off and no progress task. All run state lives in instance fields, so SetDadosRGPD
' must run before ImprimeMapa, because it creates the guardian list that ImprimeMapa appends to.
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.Helper
Imports InovarServices.EnsinoSecundario
Imports InovarServices.Semestres.Helpers.SemestresReportsHelper
Imports i9.Services.AtividadesExtra.Services
Imports InovarServices.Semestres.Relatorios
Imports Telerik.Reporting
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarDal
Imports Gizmox.WebGUI.Forms

Public Class S15
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IAmReportComunicacoes
    Implements IHaveDadosSensiveis

    Dim _mysession As SessionHelper
    Dim _myapp As ApplicationHelper
    ''' <summary>
    ''' Passed to Publish in AbreDoc; a button click keeps True, while Print(send) and
    ''' PrintComunicacoes overwrite it.
    ''' </summary>
    Dim _send As Boolean = True
    Dim _pdf As Byte()
    ''' <summary>
    ''' Guardians of every student rendered in the current run. SetDadosRGPD recreates it,
    ''' ImprimeMapa adds to it, and AbreDoc logs it, so it is Nothing until SetDadosRGPD has run.
    ''' </summary>
    Dim _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' True on the interactive path and False for communications. It decides whether Imprime shows
    ''' the missing-student warning and whether AbreDoc calls HideWarningMessage.
    ''' </summary>
    Dim _showWarning As Boolean

    ''' <summary>
    ''' This field and the school fields below are refilled at the start of every run by Print or
    ''' PrintComunicacoes, so they hold the same values for every student in that run.
    ''' </summary>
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

    Public Sub New()
        MyBase.New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S15")
        Me.ButtonToolTip = "Registo de avaliação interna do secundário (último período)"
        ' The button click is routed to the parameterless Print, which starts the dialog-driven
        ' flow.
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' Only SetPreConfigs sets this field, and PrintComunicacoes falls back to a default when it is
    ''' Nothing. The interactive path uses the DTO returned by the dialog instead.
    ''' </summary>
    Private options As PrePrintDTO

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip()
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText())
        End Get
    End Property

    ''' <summary>
    ''' Even when a caller passes send, the flow still goes through the interactive dialog; only the
    ''' flag given to Publish changes.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundario}
        End Get
    End Property

    ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first added as False, so the dictionary always has a
            ' complete key set. Only class, student and all-situations are then switched on.
            Dim ret As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each so As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(so) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Aluno) = True
            ret(ReportDataNeeded.TodasSituacoes) = True
            Return ret
        End Get
    End Property

    Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private Sub Print()

        '-------Variáveis que não variam com o aluno-------
        _showWarning = True
        Me._mysession = SessionHelper.GetFromSession()
        Me._myapp = ApplicationHelper.GetFromApplication()
        _TotalAulasFaltasPorPeriodo = Me._myapp.Config.TotalAulasFaltasPorPeriodo
        Me._anoLectivo = Me._mysession.AnoLectivo.Texto
        _anoLectivoInteiro = Me._mysession.AnoLectivo.Inteiro
        _logotiposRelatoriosDataTable = Me._myapp.Logo
        Me._nomeEscolaImpressao = Me._myapp.Escola.NomeImpressao
        _moradaEscola = Me._myapp.Escola.Morada
        _codigoPostalEscola = Me._myapp.Escola.CodigoPostal
        _telefoneEscola = Me._myapp.Escola.Telefone
        _faxEscola = Me._myapp.Escola.Fax
        _emailEscola = Me._myapp.Escola.Email
        ' Besides registering the user entity, this resets _encEdus, which must happen before any
        ' page is rendered.
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador)

        ' Either a single class id or a non-empty multi-class list is enough to continue; the
        ' student check comes later, in Imprime.
        If Me._mysession.Report.FK_Turma = 0 AndAlso Me._mysession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            Dim text = $"Este documento destina-se ao último {Resources.Lang.Periodo.ToLower} do ano.{Environment.NewLine} Para os {Resources.Lang.Periodos.ToLower} anteriores use o EB56."
            ' PrePrint.Open receives these dialog options and ImprimeApenas3Periodo as its
            ' callback, so the period is never taken from the dialog.
            Dim opcoes = {Tuple.Create(PrePrint.Opcao.InfoMsg, New Object() {text}), Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}),
                Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                Tuple.Create(PrePrint.Opcao.DominiosNotas, New Object() {}),
                Tuple.Create(PrePrint.Opcao.Alinea, New Object() {}), Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {}),
                Tuple.Create(PrePrint.Opcao.ComMorada, New Object() {})}
            PrePrint.Open(AddressOf ImprimeApenas3Periodo, opcoes)
        End If
    End Sub

    Private _utilizaSumarios As Boolean
    Private _DominiosComNotas As Boolean
    Private _periodo As Integer
    Private _todosAlunos As Boolean
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _extensao As String
    Private _dominio As Boolean
    Private _comAlineas As Boolean
    Private _folhaEmbrancoSeparar As Boolean

    Private Sub ImprimeApenas3Periodo(options As PrePrintDTO)
        ' Whatever the dialog held, this report always uses period 3.
        options.Periodo = 3
        Imprime(options)
    End Sub

    Private Overloads Sub Imprime(options As PrePrintDTO)
        Me.Imprime(options, True)
    End Sub

    ''' <summary>
    ''' The student, enrolment, class and class list come from the session's report selection.
    ''' </summary>
    Private Overloads Sub Imprime(options As PrePrintDTO, abreProgress As Boolean)
        Me.Imprime(options, abreProgress, Me._mysession.Report.FK_Aluno, Me._mysession.Report.FK_Matricula, Me._mysession.Report.FK_Turma, Me._mysession.Report.Turmas)
    End Sub

    Dim _turmas As Generic.Dictionary(Of Integer, String)
    Dim _FK_Aluno As Integer
    Dim _FK_Matricula As Integer
    Dim _FK_Turma As Integer

    Private Overloads Sub Imprime(options As PrePrintDTO, abreProgress As Boolean, idAluno As Integer, idMatricula As Integer, idTurma As Integer,
                                  turmas As Generic.Dictionary(Of Integer, String))
        Me.Cursor = Cursors.WaitCursor

        ' Both the student id and the enrolment id must be non-zero. For example, student 42 with
        ' enrolment 0 stops here, and the warning appears only on the interactive path. The check
        ' also applies when all students are requested.
        Dim iss = {idAluno, idMatricula}
        If UiExtensions.IsIn(0, iss) Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return
        End If

        ' The values are copied into fields because PrintReport and AbreDoc take no parameters and
        ' may run inside the async task.
        Me._FK_Aluno = idAluno
        Me._FK_Matricula = idMatricula
        Me._FK_Turma = idTurma
        Me._turmas = turmas
        Me._DominiosComNotas = options.MostraNotaDoDominio
        Me._dominio = options.MostraDominio
        Me._periodo = options.Periodo
        Me._todosAlunos = options.TodosAlunos
        Me._tipo = options.Formato
        Me._extensao = options.Extensao
        Me._comAlineas = options.Alineas
        Me._folhaEmbrancoSeparar = options.FolhaEmBrancoSeparar
        _matriculasAlunosSelecionados = Me._mysession.Report.Matriculas
        _comMorada = options.ComMorada
        ' The period date list is fetched once per run and then passed to every ImprimeMapa call.
        _listaDatasPeriodos = UtilsNewLayout.DaListaDatasPeriodos
        ' The communications path runs synchronously, so _pdf is already set when
        ' PrintComunicacoes returns.
        If Not abreProgress Then
            PrintReport()
            AbreDoc()
            Return
        End If
        ' On the interactive path, PrintReport and AbreDoc are handed to ASyncTask.
        Dim task As New ASyncTask(300)
        task.Run(AddressOf PrintReport, AddressOf AbreDoc)
    End Sub

    Dim _matriculasAlunosSelecionados As Generic.Dictionary(Of Integer, Integer)

    Private Sub PrintReport()
        If _turmas.Count > 0 Then
            For Each k In _turmas
                If _todosAlunos Then
                    For Each x In (From y As DTOAlunoDaTurmaEDisciplina In New TurmaServiceNovoLayout().DaListaAlunosTurma(k.Key, False) Order By y.NomeAluno)
                        ImprimeMapa(x.PK_Aluno, x.FK_Matricula, k.Key, _periodo, _tipo, Me._listaDatasPeriodos)
                    Next
                    Continue For
                End If
                If _matriculasAlunosSelecionados IsNot Nothing AndAlso _matriculasAlunosSelecionados.Any() Then
                    ' The key is the enrolment id and the value is the student id, matching the
                    ' argument order of ImprimeMapa.
                    For Each k2 In _matriculasAlunosSelecionados
                        ImprimeMapa(k2.Value, k2.Key, k.Key, _periodo, _tipo, Me._listaDatasPeriodos)
                    Next
                    Continue For
                End If
                ImprimeMapa(_FK_Aluno, _FK_Matricula, k.Key, _periodo, _tipo, Me._listaDatasPeriodos)
            Next
        Else
            ' This branch handles an empty class list, which is always the case for
            ' PrintComunicacoes because it passes an empty dictionary.
            If _todosAlunos Then
                For Each x In (From y As DTOAlunoDaTurmaEDisciplina In New TurmaServiceNovoLayout().DaListaAlunosTurma(_FK_Turma, False) Order By y.NomeAluno)
                    ImprimeMapa(x.PK_Aluno, x.FK_Matricula, _FK_Turma, _periodo, _tipo, Me._listaDatasPeriodos)
                Next
            Else
                ImprimeMapa(_FK_Aluno, _FK_Matricula, _FK_Turma, _periodo, _tipo, Me._listaDatasPeriodos)
            End If
        End If
    End Sub

    Private _listaDatasPeriodos As List(Of Date)

    ''' <summary>
    ''' Runs after every page has been added: it publishes the accumulated pages into _pdf, then
    ''' logs the guardians collected during rendering.
    ''' </summary>
    Private Sub AbreDoc()
        If Not _showWarning Then
            ' The warning message is hidden only when warnings are off, which is the
            ' communications path.
            HideWarningMessage()
        End If
        Me._pdf = Me.Publish(_send, _tipo, _extensao, "", Me._folhaEmbrancoSeparar)
        SaveRGPDLog(_encEdus)
    End Sub

    ''' <summary>
    ''' Defaults to True until Imprime copies options.ComMorada into it.
    ''' </summary>
    Private _comMorada As Boolean = True

    ''' <summary>
    ''' Renders one student's page for one class. It loads the assessment table, works out the
    ''' period dates, transition result, guardian details and team synthesis, and appends the report
    ''' page.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, periodo As Integer, tipo As InovarMais.Core.Shared.DownloadContentType,
                            listaDatasPeriodos As List(Of Date))
        Dim Ts As New TurmaServiceNovoLayout
        ' Recomputed for each call because the setting depends on the class.
        Me._utilizaSumarios = Me._mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        Dim niveisEnsino As Generic.Dictionary(Of NivelEnsino, Boolean) = Ts.VerificaAnoTurmaPelaTurma(pkTurma)
        Dim nomeCiclo = Ts.DaNivelEnsinoTurma(pkTurma)
        Dim curso = (New InovarServices.EnsinoBasico.CurriculosService).DaCursoDaTurma(pkTurma)
        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, periodo)
        Dim momento = Semestres.MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
        ' "3.ºP" is the label kept on the non-semester path; the semester branch replaces it with
        ' the moment's short name.
        Dim datainicioperiodo, dataTermoPeriodo As Date, Momento_ As String = "3.ºP"
        Dim it As DataTable = New DataTable
        ' This branch is taken only when the school uses semesters this year and the class has a
        ' last moment. There, the period number becomes the moment id, and the later calls use
        ' that id. Otherwise the dates come from the period date list.
        If Vars.SingularCases.EscolaUsaSemestres(_anoLectivoInteiro) AndAlso momento IsNot Nothing Then
            it = New Semestres.Relatorios.S15().Imprimir(pkTurma, pkMatricula, _utilizaSumarios, _comAlineas, True)
            periodo = momento.Id
            nomePeriodo = SemestresReportsHelper.GetNomeMomento(momento.Id)
            Momento_ = momento.DesignacaoCurta
            datainicioperiodo = momento.Inicio
            dataTermoPeriodo = momento.Fim
        Else
            Dim aux = BuildDatasPeriodos(periodo, listaDatasPeriodos, True)
            datainicioperiodo = aux.DataInicio
            dataTermoPeriodo = aux.DataTermo
            it = New EnsinoSecundario.ImpressoesService().ImprimirMapa015(pkTurma, pkMatricula, periodo, _utilizaSumarios, _comAlineas, True)
        End If

        ' The assessment table is passed along with the student, year, period, date range and the
        ' names of the table's subject, descriptive synthesis, qualitative assessment and absence
        ' columns.
        ConsultaService.GetAvaliacaoParaReports(it, pkAluno, _anoLectivoInteiro, periodo,
                                                datainicioperiodo, dataTermoPeriodo,
                                                True,
                                                "Disciplina", "SinteseDescritiva",
                                                "Avaliacao_Qualitativa",
                                                "F_Justificadas", "F_InJustificadas", "F_Total")

        Dim TurmaService_ As New InovarServices.EnsinoBasico.TurmaService
        Dim utilService As New GLOBAL_.UtilService
        Dim Transita As String = ""
        Dim Imprimir3Logotipos As Boolean = False
        ' The flag is set to print three logos only for courses whose internal code is in this
        ' fixed list.
        If curso.CodigoInterno.IsIn({204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 387, 388, 478, 479, 488, 489, 490, 491, 492, 493, 494, 495, 496, 497, 498, 499, 500, 501, 502, 503, 504, 505, 506, 507, 508, 509, 510, 623, 624, 629, 659}) Then
            'Guine Bissau do 7º ao 9º
            'Cabo Verde
            Imprimir3Logotipos = True
        End If

        ' Transita stays an empty string when there is no assessment link for this enrolment and
        ' class.
        Dim avm As DALENSINOBASICO.AvaliacaoMatriculaTurma = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                                                              .Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                                              .And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                                                              .ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)()
        If avm IsNot Nothing Then
            Dim am As New DALENSINOBASICO.AvaliacaoMatricula(avm.Fk_AvaliacaoMatricula)
            Transita = am.Avaliacao
        End If

        Dim ai As DTOAlunoIdentSimples = (New GLOBAL_.AlunoService).GetIdentificacaoSimples(pkAluno)
        Dim mat As New DALENSINOBASICO.Matricula(pkMatricula)
        Dim tur As New DALENSINOBASICO.Turma(pkTurma)
        Dim ane As New DALIDENT.NomeAnoEscolar(mat.Fk_AnoNaTurma)
        ' This record is read from the enrolment's level and is used for the Nivel field only when
        ' the class is neither pre-school nor basic; otherwise Nivel shows " - -".
        Dim cen As New DALIDENT.NomeAnoEscolar(mat.Fk_Nivel)
        Dim nomeANo = ane.Designacao
        Dim nomeTurma = tur.Designacao
        Dim txnome As String = ""
        Dim txresid As String = ""
        Dim txlocal As String = ""
        Dim txcodpost As String = ""
        Dim ee = (New MatriculaService).DaDadosEncarregadoEducacao(mat.Fk_EncarregadoEducacao)
        txnome = ee.Nome
        txresid = ee.Residencia
        ' The postcode line is CP4, a dash, CP3, a space and the locality; for example "4700",
        ' "001" and "Braga" give "4700-001 Braga".
        txcodpost = ee.CP4 & "-" & ee.CP3 & " " & ee.Localidade
        ' Guardians are added once per rendered page, so a guardian with several students appears
        ' several times in the log input.
        _encEdus.Add(ee)

        Dim alinea = ""
        If it.Rows.Count > 0 Then
            ' Read from the first row's "Alinea" column, defaulting to "" when it is missing. With
            ' an empty value, the text then begins with the legend's separator.
            alinea = it.Rows(0).Try(Of String)("Alinea", "")
        End If
        alinea += "; SP - Situação Pendente; NP - Não Progride; NA - Não Aprovado; A - Aprovado; P - Progride; AE - Admitido Exame"

        ' Looked up by enrolment and period; on the semester path the period is the moment id.
        Dim EquipaPedagogicaSintese_ As DALENSINOBASICO.EquipaPedagogicaSintese = (New ProfessorService).DaEquipaPedagogicaSinteses(mat.Pk_Matricula, periodo)

        Dim TutorNome = "O(A) Diretor(a) de Turma"

        Dim report As New Relatorios.Alunos.S15(New Relatorios.Alunos.S15.Construtor With {.IDRelatorio = Me.NomeReduzidoRelatorio,
                .EncEducacao = txnome, .Morada = txresid, .Localidade = txlocal, .CodPostal = txcodpost, .CicloEnsino = nomeCiclo,
                .AnoLetivo = Me._anoLectivo, .Periodo = nomePeriodo,
                .Momento = Momento_,
                .Ano = TurmaService_.DaNomeAnoTurma(pkTurma),
                .Turma = TurmaService_.DaDesignacaoTurma(pkTurma),
                .NomeAluno = ai.Nome, .NumProcesso = ai.Processo,
                .Nivel = If(niveisEnsino(NivelEnsino.PreEscolar) OrElse niveisEnsino(NivelEnsino.Basico), " - -", cen.Designacao),
                .MedidasApoio = EquipaPedagogicaSintese_.MedidasApoio,
                .TituloDocente = TutorNome, .ApreciacaoGlobal = EquipaPedagogicaSintese_.ApreciacaoGlobal,
                .Alineas = alinea, .Transita = Transita, .MostraTransita = True, .MostraNotaDominio = Me._DominiosComNotas,
                .MostraDominio = Me._dominio,
                .RelatorioS015F = True,
                .Imprimir3Logotipos = Imprimir3Logotipos,
                .MostraMorada = _comMorada
                        })
        ' The table is handed to the report, the report is applied, and the page is added before
        ' the table is disposed.
        report.AddSource(it)
        report.SetToReport()
        Me.AddPage(report, tipo, False)
        it.Dispose()

    End Sub

    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio)
        Me._encEdus = New List(Of DTOEncEducacao)
    End Sub

    ''' <summary>
    ''' Converts the collected guardians into entities and logs them with "Morada" as the field that
    ''' was exposed.
    ''' </summary>
    Private Sub SaveRGPDLog(encEdus As Generic.IEnumerable(Of DTOEncEducacao))
        RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.Encarregado),
                     {"Morada"}.ToList)
    End Sub


    ''' <summary>
    ''' Clears the previous pages and PDF so one instance can be reused per call. It takes session
    ''' and application state from the DTO, defaults options to a single student in period 3, and
    ''' prints synchronously through the single-class branch.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        Me.ClearPages()
        Me._pdf = Nothing
        Me._send = send

        Me._mysession = dtoR.MySession
        Me._myapp = dtoR.MyApp
        _TotalAulasFaltasPorPeriodo = Me._myapp.Config.TotalAulasFaltasPorPeriodo
        Me._anoLectivo = Me._mysession.AnoLectivo.Texto
        _anoLectivoInteiro = Me._mysession.AnoLectivo.Inteiro
        _logotiposRelatoriosDataTable = Me._myapp.Logo
        Me._nomeEscolaImpressao = Me._myapp.Escola.NomeImpressao
        _moradaEscola = Me._myapp.Escola.Morada
        _codigoPostalEscola = Me._myapp.Escola.CodigoPostal
        _telefoneEscola = Me._myapp.Escola.Telefone
        _faxEscola = Me._myapp.Escola.Fax
        _emailEscola = Me._myapp.Escola.Email
        SetDadosRGPD(dtoR.GetEntidadeUtilizador)
        Me._showWarning = False
        If Me.options Is Nothing Then
            SetPreConfigs(New PrePrintDTO With {.TodosAlunos = False, .Periodo = 3})
        End If

        Imprime(options, False, idAluno, idMatricula, idTurma, New Generic.Dictionary(Of Integer, String))
    End Sub

End Class
