' Builds the exam evaluation record as one page per enrolment and publishes the pages together as
' a single document. An interactive click runs Print, which opens a pre-print options dialog and
' passes Imprime as its callback. Imprime picks the enrolments, calls ImprimeMapa once for each,
' and then calls Finish, which publishes the document and logs guardian address access when
' addresses were printed. PrintComunicacoes is a second entry point. It takes session, school and
' report data from a DTOReport and prints a single enrolment without the dialog. Both paths must
' set _mysession, _acores, _send and _encEdus before ImprimeMapa runs.
Imports Docs.Printing
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.Semestres
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos
Imports RGPD

''' <summary>
''' Implements the report-button and communications interfaces, adds pages and publishes through
''' members it inherits, and calls the RGPD logging helpers on its base class.
''' </summary>
Public Class EB060EX
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes

    '------------------------------------------------------------------------------------[VARIÁVEIS INTERNAS]
    Dim _mysession As SessionHelper
    ''' <summary>
    ''' True when the school's Escola.Acores flag is set; it is passed to whichever evaluation data
    ''' service ImprimeMapa chooses.
    ''' </summary>
    Dim _acores As Boolean
    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with send enabled; Print(send) and
    ''' PrintComunicacoes overwrite it.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Set by Finish to the published bytes; PrintComunicacoes clears it first so a failed run
    ''' cannot return an earlier document.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' Guardian data gathered once per printed enrolment; SetDadosRGPD recreates the list, so each
    ''' run logs only its own guardians.
    ''' </summary>
    Dim _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' Supplied by PrintComunicacoes, or created on first use in ImprimeMapa; it provides the
    ''' global evaluation rows for each page.
    ''' </summary>
    Dim _dtoR As DTOReport
    ''' <summary>
    ''' True on the interactive path and False on the communications path; it decides whether
    ''' Imprime warns about a missing selection and whether Finish hides the warning message.
    ''' </summary>
    Dim _showWarning As Boolean
    ''' <summary>
    ''' Preset options stored by SetPreConfigs and read only by PrintComunicacoes; Imprime uses the
    ''' options the dialog passes to it.
    ''' </summary>
    Dim options As PrePrintDTO

    '------------------------------------------------------------------------------------[CONSTRUTOR]
    Public Sub New()
        ' The caption comes from PrintHelper with certification applied, using "EB060Ex" as the
        ' base name.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB060Ex")
        ButtonToolTip = "Registo de Avaliação (Exame)"
        ' A click runs the parameterless Print, so _send keeps its current value.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on each read; it serves as the report ID, the published
            ' file name and part of the RGPD description.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Marks every ReportDataNeeded value as not needed first, so only the five entries set
            ' below are requested.
            Dim dados As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dados(item) = False
            Next
            dados(ReportDataNeeded.Aluno) = True
            dados(ReportDataNeeded.Alunos) = True
            dados(ReportDataNeeded.Turma) = True
            dados(ReportDataNeeded.AnoLectivo) = True
            dados(ReportDataNeeded.TodasSituacoes) = True
            Return dados
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Basico, NivelEnsino.Secundario}
        End Get
    End Property

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    '------------------------------------------------------------------------------------[MÉTODOS]
    Private Sub Print()
        'Log no historico.
        Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(MyBase.SessionId))
        ' The interactive path shows warnings; PrintComunicacoes turns them off.
        _showWarning = True
        '-----------------------
        _mysession = SessionHelper.GetFromSession()
        _acores = ApplicationHelper.GetFromApplication.Escola.Acores
        ' Also resets _encEdus, so it must run before any page is built.
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())

        ' FK_Turma 0 means no class is selected; the dialog is not opened and nothing is printed.
        If _mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else

            Dim prePrintList As New List(Of Tuple(Of PrePrint.Opcao, Object()))
            ' Schools that use semesters get the Momentos option; all others get Periodo. The
            ' remaining options are the same for every class.
            prePrintList.AddRange(New Tuple(Of PrePrint.Opcao, Object())() {
                                  If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro),
                                      Tuple.Create(PrePrint.Opcao.Momentos, New Object() {}),
                                      Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})
                                      ),
                                  Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.DominiosNotas, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.PDAs, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.ComAvaliacoesGlobais, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.ImpressaoContinua, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.NumeroAluno, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.ComMorada, New Object() {}),
                                  Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {})})
            Dim adiconaAverbamento As Boolean
            ' VerificaAnoTurmaPelaTurma returns a flag per education level; the Basico entry
            ' decides whether the endorsement option can appear.
            adiconaAverbamento = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(_mysession.Report.FK_Turma)(NivelEnsino.Basico)
            ' The endorsement option is added only for a Basico class in period 3, and it is
            ' preset to True.
            If adiconaAverbamento = True AndAlso _mysession.AnoLectivo.Periodo = 3 Then
                prePrintList.Add(Tuple.Create(PrePrint.Opcao.ComAverbamento, New Object() {True}))
            End If
            ' Imprime runs with the options chosen in the dialog.
            PrePrint.Open(AddressOf Imprime, prePrintList.ToArray())
        End If

    End Sub

    Private Sub Imprime(options As PrePrintDTO)

        If options.TodosAlunos = False AndAlso _mysession.Report.Matriculas.Count = 0 Then

            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If

        Else

            'Aqui sim, vamos buscar os dados relativos ao aluno
            If options.TodosAlunos Then
                ' Prints every student returned for the class, in order of student name; each
                ' row's FK_Matricula identifies the enrolment.
                For Each row In (From x In New TurmaServiceNovoLayout().DaListaAlunosTurma(_mysession.Report.FK_Turma, 1, 8) Order By x.NomeAluno)
                    ImprimeMapa(row.FK_Matricula, options.Formato, options.Periodo, options.PDAsPreenchidas, options.MostraNotaDoDominio, options.MostraDominio, options.ComAverbamentos, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.NumeroAluno, options.ComMorada)
                Next
            Else
                If _mysession.Report.Matriculas.Count > 0 Then
                    ' The keys of the selected Matriculas are the enrolment IDs passed to
                    ' ImprimeMapa.
                    For Each m In _mysession.Report.Matriculas
                        ImprimeMapa(m.Key, options.Formato, options.Periodo, options.PDAsPreenchidas, options.MostraNotaDoDominio, options.MostraDominio, options.ComAverbamentos, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.NumeroAluno, options.ComMorada)
                    Next
                End If
            End If

            ' Runs once, after every page has been added, so the whole batch is published as one
            ' document.
            Finish(options)
        End If
    End Sub

    ''' <summary>
    ''' Builds and adds one report page for a single enrolment.
    ''' </summary>
    Private Sub ImprimeMapa(pkMatricula As Integer, tipo As DownloadContentType, periodo As Integer, fillPDA As Boolean,
        notasNosDominios As Boolean, mostraDominio As Boolean, carregaAverbamento As Boolean, comAvaliacoesGlobais As Boolean,
        impressaoContinua As Boolean, numeroAluno As PreImpressao_NumeroAluno.NumeroAluno, comMorada As Boolean)

        'Dados da matricula
        Dim myMatricula = New Matricula(pkMatricula)
        Dim tService = New TurmaServiceNovoLayout()

        Dim cicloEnsino As String = tService.DaNivelEnsinoTurma(myMatricula.Fk_Turma)

        ' Recalculates the class's lesson counts from the lesson summaries before any evaluation
        ' data is read.
        _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(myMatricula.Fk_Turma)

        Dim momento = MomentosAvaliacaoHelper.GetLastMomento(myMatricula.Fk_Turma)

        Dim periodoExtenso As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(myMatricula.Fk_Turma, periodo)

        Dim dataInicio, dataTermo As DateTime
        Dim dtMapa As New DataTable
        ' Without an evaluation moment, the period dates and data come from the period tables.
        ' With a moment, periodo is replaced by momento.Id. For example, if the last moment has Id
        ' 2, the extra activities, pedagogical team and global evaluation calls below all receive
        ' 2, and the title comes from GetNomeMomento.
        If momento Is Nothing Then
            Dim dadosPeriodo As DadosPeriodoParaPautas = Helper.BuildDatasPeriodos(periodo, UtilsNewLayout.DaListaDatasPeriodos, True)
            dataInicio = dadosPeriodo.DataInicio
            dataTermo = dadosPeriodo.DataTermo

            dtMapa = New RegistoAvaliacaoService().EB060Ex(pkMatricula, periodo, _acores, True)
        Else
            dtMapa = New InovarServices.Semestres.Relatorios.EB060ex().EB060Ex(pkMatricula, momento, _acores, True)
            periodo = momento.Id
            periodoExtenso = SemestresReportsHelper.GetNomeMomento(momento.Id)
            dataInicio = momento.Inicio
            dataTermo = momento.Fim
        End If

        ' Merges extra-activity evaluations into dtMapa for this student, school year, period and
        ' date range, writing into the named columns.
        i9.Services.AtividadesExtra.Services.ConsultaService.GetAvaliacaoParaReports(dtMapa,
                       myMatricula.Fk_Aluno, _mysession.AnoLectivo.Inteiro, periodo, dataInicio,
                       dataTermo, True, "Disciplina", "SinteseDescritiva", "Avaliacao_Qualitativa",
                       "F_Justificadas", "F_InJustificadas", "F_Total")

        Dim eqPedagogicaSintese = New ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)

        Dim identity = New InovarServices.GLOBAL_.AlunoService().GetIdentificacaoSimples(myMatricula.Fk_Aluno)


        Dim NomeTurma As String = ""
        Dim NomeAno As String = ""
        Dim dTurma = New Turma(myMatricula.Fk_Turma)

        NomeAno = (New NomeAnoEscolar(myMatricula.Fk_AnoNaTurma)).Designacao
        NomeTurma = dTurma.Designacao
        'Get Nivel
        Dim NivelAluno As New NomeAnoEscolar(myMatricula.Fk_Nivel)
        Dim dic As Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, Boolean) = tService.VerificaNivel(NivelAluno.Fk_NivelEnsino)

        Dim EncEd As String = ""
        Dim ResidenciaEE As String = ""
        Dim LocalidadeEE As String = ""
        Dim CodigoPostal As String = ""

        Dim dadosEe = New MatriculaService().DaDadosEncarregadoEducacao(myMatricula.Fk_EncarregadoEducacao)

        EncEd = dadosEe.Nome
        ResidenciaEE = dadosEe.Residencia
        ' Joins the postal code parts and locality; for example, CP4 "4000", CP3 "123" and
        ' Localidade "Porto" give "4000-123 Porto".
        CodigoPostal = dadosEe.CP4 & "-" & dadosEe.CP3 & " " & dadosEe.Localidade

        ' Each guardian is collected here, but Finish logs the list only when addresses were
        ' included.
        _encEdus.Add(dadosEe)

        Dim primeiraString As String = ""
        Dim primeiraIn As Integer = 0
        Dim segundaIn As Integer = 0
        Dim terceiraIn As Integer = 0
        Dim quartaIn As Integer = 0
        Dim quintaIn As Integer = 0


        Dim lasLinha As DataRow
        ' Lesson and absence counts come from the first row only. An empty table leaves the alinea
        ' blank and every count at 0, and Try supplies 0 for missing values.
        If dtMapa.Rows.Count > 0 Then
            lasLinha = dtMapa.Rows(0)

            primeiraString = lasLinha.Try("Alinea")
            primeiraIn = lasLinha.Try("A_Previstas", 0)
            segundaIn = lasLinha.Try("A_Dadas", 0)
            terceiraIn = lasLinha.Try("A_Assistidas", 0)
            quartaIn = lasLinha.Try("F_Justificadas", 0)
            quintaIn = lasLinha.Try("F_InJustificadas", 0)
        End If

        'Transitou ou não ?
        'Buscar dados do aluno
        Dim mService = New MatriculasNovoLayoutService()
        Dim idMatricula = myMatricula.Pk_Matricula
        Dim transita = mService.ListarMencaoByIdMatricula(idMatricula, myMatricula.Fk_Turma)

        ' The label reads "DIAS DE AULAS" when the class's PDAs are counted per day.
        Dim lblAulas As String = If(New PDAsService().PorDia(myMatricula.Fk_Turma),
                "DIAS DE AULAS",
                "AULAS")
        ' Ano appends "º Ano" when the level's Fk_NivelEnsino is above 1; for example, designation
        ' "7" becomes "7º Ano". F_Total is the sum of both absence counts, so 3 justified and 2
        ' unjustified give 5. Nivel is blank for Basico. NProcesso shows the process number or the
        ' class order number, depending on the chosen option.
        Dim mapa = New EB060_EX(New EB060_EX.Construtor() _
            With {.IDRelatorio = NomeReduzidoRelatorio,
                    .A_Assistidas = terceiraIn,
                    .AulasOuDias = lblAulas,
                    .A_Dadas = segundaIn,
                    .A_Previstas = primeiraIn,
                    .Alineas = primeiraString,
                    .Ano = String.Concat(NomeAno, If(NivelAluno.Fk_NivelEnsino > 1, "º Ano", "")),
                    .AnoLetivo = _mysession.AnoLectivo.Texto,
                    .CicloEnsino = cicloEnsino,
                    .CodigoPostalEE = CodigoPostal,
                    .EncEducacao = EncEd,
                    .F_Injustificadas = quintaIn,
                    .F_Justificadas = quartaIn,
                    .F_Total = quartaIn + quintaIn,
                    .LocalidadeEE = LocalidadeEE,
                    .MoradaEE = ResidenciaEE,
                    .Nivel = If(dic(NivelEnsino.Basico), "", NivelAluno.Designacao),
                    .NomeAluno = identity.Nome,
                    .NProcesso = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, identity.Processo, myMatricula.NumeroOrdemTurma),
                    .Periodo = periodoExtenso,
                    .TituloDocente = UtilService.GetDirectorDesignation(dTurma.Fk_Ano),
                    .Transita = transita,
                    .Turma = NomeTurma,
                    .MedidasApoio = eqPedagogicaSintese.MedidasApoio,
                    .ApreciacaoGlobal = eqPedagogicaSintese.ApreciacaoGlobal
                    },
                New EB060_EX.Configuracao() With {
                    .MostraAvaliacaoGlobal = comAvaliacoesGlobais,
                    .Intercalar = False,
                    .MostraDominio = mostraDominio,
                    .MostraNotaDominio = notasNosDominios,
                    .MostraTransita = carregaAverbamento,
                    .PreenchePDA = fillPDA,
                    .DisciplinaNaMesmaPagina = Not impressaoContinua,
                    .NumeroAluno = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.NumProcesso, Relatorios.Alunos.Enums.NumeroAluno.NumLista),
                    .MostraMorada = comMorada
                    })
        ' On the interactive path no DTOReport was supplied, so one is created once and reused for
        ' later pages.
        If _dtoR Is Nothing Then _dtoR = New DTOReport()
        mapa.AddSource(dtMapa)
        mapa.AddSourceToAvaliacaoGlobal(_dtoR.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        ' The page is only accumulated here; Finish publishes it.
        AddPage(mapa, tipo, False)

    End Sub

    Private Sub Finish(options As PrePrintDTO)
        ' On the communications path the warning message is hidden before publishing.
        If Not _showWarning Then HideWarningMessage()
        ' Stores the result in the field behind the PDF property.
        _PDF = PublishWithFileName(_send, options, NomeReduzidoRelatorio)
        ' Guardian address access is logged only when addresses were printed.
        If options.ComMorada Then
            '--------------------------> RGPD <-------------------------
            SaveRGPDLog(_encEdus)
        End If
    End Sub

    Private Sub SetDadosRGPD(entidadeUser As RGPD_LOG_Entidade)
        ' Registers the user entity, using the short and long report names together as the
        ' description, and starts an empty guardian list.
        RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
        _encEdus = New List(Of DTOEncEducacao)
    End Sub

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Logs access to the Morada item for each collected guardian.
        MyBase.RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.Morada),
                               New String() {"Morada"}.ToList)
    End Sub

    ''' <summary>
    ''' Prints one enrolment without the dialog. Pages and PDF are cleared first so nothing from an
    ''' earlier run is carried into this document.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _PDF = Nothing
        _dtoR = dtoR
        _send = send
        _mysession = dtoR.MySession
        _acores = dtoR.MyApp.Escola.Acores
        SetDadosRGPD(dtoR.GetEntidadeUtilizador)
        _showWarning = False
        If options Is Nothing Then SetPreConfigs(New PrePrintDTO() With {
.TodosAlunos = False
})
        ' The preset or default options supply the format, period and display flags, and Finish
        ' publishes this single page.
        ImprimeMapa(idMatricula, options.Formato, options.Periodo, options.PDAsPreenchidas, options.MostraNotaDoDominio, options.MostraDominio, options.ComAverbamentos, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.NumeroAluno, options.ComMorada)
        Finish(options)
    End Sub
End Class
