' Builds a per-student assessment record report and publishes it as a document. Clicking opens a
' print-options dialog whose choices go to Imprime. Imprime packs them into a MyDataEB056 and runs
' PrintMassiveData, directly or in a background task, then DoFinalWork publishes the pages.
' PrintMassiveData calls ImprimeMapa once per enrollment, and each call reads grades, guardian
' data, team notes and transition details and adds one page. The fields _mysession, _pkTurma,
' _niveis and _encEdus are shared state and must be set before Imprime runs. PrintComunicacoes
' skips the dialog and prints a single enrollment synchronously.
Imports Relatorios.Alunos.Enums
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports System.Data
Imports MembershipRolesProfiles.RGPD

''' <summary>
''' Report button that also supplies sensitive-data logging and a communications entry point; page
''' accumulation and publishing come from the base button.
''' </summary>
Public Class EB056
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes
    ''' <summary>
    ''' Session data, loaded from the current session in Print or taken from the DTOReport in
    ''' PrintComunicacoes; the three-argument Imprime reads its Report section.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Passed to PublishWithFileName; Print(send) sets it, while a plain click keeps the previous
    ''' value, which starts as True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Result of PublishWithFileName in DoFinalWork, exposed through PDF; PrintComunicacoes clears
    ''' it before printing.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Guardian records gathered by ImprimeMapa, one per printed student; SetDadosRGPD creates a
    ''' new list, so it must run before any page is built.
    ''' </summary>
    Private _encEdus As List(Of InovarServices.DALDTOs.DTOEncEducacao)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Parameters for one print run, passed as Object to PrintMassiveData; the same instance is
    ''' reused for every student, with PK_Matricula overwritten before each ImprimeMapa call.
    ''' </summary>
    Public Class MyDataEB056
        Public Property IDTurma As Integer
        Public Property MostraFinalFCTPAF As Boolean = False
        Public Property PK_Matricula As Integer
        Public Property comNotasInternas As Boolean
        Public Property comAlineas As Boolean
        ''' <summary>
        ''' Set only through the backing field in the constructors; ImprimeMapa uses it to resolve
        ''' period start and end dates when no semester moment is chosen.
        ''' </summary>
        Public ReadOnly Property ListaDatasPeriodos As List(Of Date)
        Public Property TodosAlunos As Boolean
        Public Property Matriculas As List(Of Integer)
        Public Property ComMorada As Boolean = True
        Public Property dtoReport As DTOReport


        ''' <summary>
        ''' Starts with a fresh DTOReport, whose PrePrintConfis Imprime fills in afterwards.
        ''' </summary>
        Public Sub New(ByVal pkMatricula As Integer, ByVal datasPeriodos As List(Of Date),
                       ByVal notasInternas As Boolean, comAlineas As Boolean)
            dtoReport = New DTOReport
            _ListaDatasPeriodos = datasPeriodos
            PK_Matricula = pkMatricula
            comNotasInternas = notasInternas
            Me.comAlineas = comAlineas
        End Sub

        ''' <summary>
        ''' Reuses the caller's DTOReport so its session and configuration carry into the run;
        ''' Nothing falls back to a new one.
        ''' </summary>
        Public Sub New(ByVal pkMatricula As Integer, ByVal datasPeriodos As List(Of Date),
                       ByVal notasInternas As Boolean, comAlineas As Boolean, dto As DTOReport)
            dtoReport = If(dto Is Nothing, New DTOReport, dto)
            _ListaDatasPeriodos = datasPeriodos
            PK_Matricula = pkMatricula
            comNotasInternas = notasInternas
            Me.comAlineas = comAlineas
        End Sub
    End Class

    ''' <summary>
    ''' _comParametros adds the global-assessment and domain options to the dialog and is passed to
    ''' both data queries; _showWarning decides whether a missing student selection shows a warning.
    ''' </summary>
    Private _comParametros As Boolean = True, _showWarning As Boolean
    ''' <summary>
    ''' Output format and extension copied from the chosen options; used when adding each page and
    ''' when publishing.
    ''' </summary>
    Private _tipo As DownloadContentType, _extensao As String
    ''' <summary>
    ''' Class used by every data query in ImprimeMapa, separate from the idTurma given to Imprime,
    ''' which only sets objs.IDTurma and the level flags.
    ''' </summary>
    Private _pkTurma As Integer
    ''' <summary>
    ''' Education-level flags for the class, set in Imprime and read in ImprimeMapa to tell
    ''' secondary from first-cycle classes.
    ''' </summary>
    Private _niveis As Dictionary(Of NivelEnsino, Boolean)
    Private _ciclo As String
    ''' <summary>
    ''' Preset options from SetPreConfigs; when present, PrintComunicacoes uses them in place of the
    ''' DTOReport's own options.
    ''' </summary>
    Private options As PrePrintDTO

    ''' <summary>
    ''' Button text comes from the certification naming helper, and the parameterless Print is
    ''' registered as the click action.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB056")

        ButtonToolTip = "Registo de Avaliação"
        SetActionToPrintClick(AddressOf Print)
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
    ''' Lets a caller choose whether the result is sent before running the normal interactive flow.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    <ComponentModel.Browsable(False)>
    Public WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    ''' <summary>
    ''' Levels for which this report is offered: basic cycles, the combined 2nd and 3rd cycle, and
    ''' secondary.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Basico_1_Ciclo, NivelEnsino.Basico_1_Ciclo_ATIVIDADES_C_N_E,
                    NivelEnsino.Basico_2_Ciclo, NivelEnsino.Basico_3_Ciclo, NivelEnsino.Basico_2_e_3_Ciclo, NivelEnsino.ESECUNDARIO, NivelEnsino.ESECUNDARIO_EFA}
        End Get
    End Property
    ''' <summary>
    ''' Run flags: third period, last year of the level, and combined 2nd and 3rd cycle class;
    ''' ImprimeMapa fetches the ECT and PAF grades only when all three are true.
    ''' </summary>
    Dim is3Periodo As Boolean = False
    Dim isUltimoAno As Boolean = False
    Dim isCEF As Boolean = False

    ''' <summary>
    ''' Starts every ReportDataNeeded value as False, then enables only class, school year, student,
    ''' students and all situations.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(value) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.AnoLectivo) = True
            d(ReportDataNeeded.Aluno) = True
            d(ReportDataNeeded.Alunos) = True
            d(ReportDataNeeded.TodasSituacoes) = True
            Return d
        End Get
    End Property

    ''' <summary>
    ''' Stores options for a later PrintComunicacoes call; the dialog path does not read them.
    ''' </summary>
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    ''' <summary>
    ''' Interactive entry point: announces the click, loads the session, prepares guardian logging,
    ''' then builds the option list for the dialog.
    ''' </summary>
    Private Overloads Sub Print()
        Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
        _showWarning = True

        _mysession = SessionHelper.GetFromSession()

        _pkTurma = _mysession.Report.FK_Turma

        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())

        ' Stops only when no class is chosen and the session lists no classes either; otherwise it
        ' continues, even with a class id of 0.
        If _pkTurma = 0 Then
            'Sempre que não selecionar a turma
            If _mysession.Report.Turmas.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If
        End If
        ' This local shadows the _niveis field and is only used to detect a combined 2nd and 3rd
        ' cycle class; Imprime fills the field itself.
        Dim _niveis = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(_pkTurma)
        isCEF = _niveis(NivelEnsino.Basico_2_e_3_Ciclo)
        If isCEF Then
            isUltimoAno = New TurmaServiceNovoLayout().VerificaTurmaUltimoAnoNoNivelEnsino(_pkTurma)
        End If

        ' Schools that use semesters get the period or moment picker; the others get the date
        ' option.
        Dim lista As List(Of PrePrint.Opcao) = New PrePrint.Opcao() {
                                                 If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro),
                                                          PrePrint.Opcao.PeriodoMomento, PrePrint.Opcao.Data),
                                                 PrePrint.Opcao.TodosAlunos,
                                                 PrePrint.Opcao.PDF_DOC,
                                                 PrePrint.Opcao.ImpressaoContinua,
                                                 PrePrint.Opcao.NumeroAluno,
                                                 PrePrint.Opcao.ImprimeNivelAno,
                                                 PrePrint.Opcao.ComMorada,
                                                 PrePrint.Opcao.Alinea,
                                                 PrePrint.Opcao.OpcaoDeNotas,
                                                 PrePrint.Opcao.FolhaEmBrancoSeparar
                                                 }.ToList()
        ' These options are offered only when parameters are enabled, which matches the flag
        ' passed to the data queries.
        If _comParametros Then
            lista.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
            lista.Add(PrePrint.Opcao.DominiosNotas)

        End If

        ' The final ECT/PAF option only makes sense for a last-year class in the combined cycle.
        If (isCEF AndAlso isUltimoAno) Then
            lista.Add(PrePrint.Opcao.ComECTPAF)
        End If

        ' The dialog calls back into the one-argument Imprime with the user's choices.
        PrePrint.Open(AddressOf Imprime, lista.ToArray())
    End Sub

    ''' <summary>
    ''' Dialog callback: shows progress and has no existing DTOReport.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO)
        Imprime(options, True, Nothing)
    End Sub

    ''' <summary>
    ''' Takes the current enrollment, class and the keys of the selected-enrollment map from the
    ''' session report.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO, comProgress As Boolean, dtoR As DTOReport)
        Dim s As SessionHelperReport = _mysession.Report
        Imprime(s.FK_Matricula, s.FK_Turma, s.Matriculas.Keys.ToList(), options, comProgress, dtoR)
    End Sub

    ''' <summary>
    ''' Shared print path: checks the selection, builds the run data, sets the level flags and runs
    ''' printing either synchronously or in a background task.
    ''' </summary>
    Private Sub Imprime(idMatricula As Integer, idTurma As Integer, idsMatriculas As List(Of Integer), options As PrePrintDTO, comProgress As Boolean, dtoR As DTOReport)
        Dim objs As MyDataEB056
        _tipo = options.Formato
        _extensao = options.Extensao

        ' Third period is recorded here for the ECT/PAF condition in ImprimeMapa.
        is3Periodo = options.Periodo = 3

        ' With no student selected and not printing everyone, the warning appears only when
        ' _showWarning is set; without it the Else branch is still skipped, so nothing is printed.
        If Not options.TodosAlunos AndAlso idsMatriculas.Count = 0 Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
        Else
            If dtoR IsNot Nothing Then
                objs = New MyDataEB056(idMatricula, UtilsNewLayout.DaListaDatasPeriodos(), options.ImprimirNotasInternas, options.Alineas, dtoR)
            Else
                objs = New MyDataEB056(idMatricula, UtilsNewLayout.DaListaDatasPeriodos(), options.ImprimirNotasInternas, options.Alineas)
            End If
            ' Every later choice in ImprimeMapa is read from these options through dtoReport.
            objs.dtoReport.PrePrintConfis = options

            objs.TodosAlunos = options.TodosAlunos
            objs.Matriculas = idsMatriculas
            objs.IDTurma = idTurma

            objs.ComMorada = options.ComMorada
            objs.MostraFinalFCTPAF = options.FinalECTPAF

            Dim sTurma = New TurmaServiceNovoLayout
            Dim sTurmaOriginal = New TurmaService
            ' Level flags and cycle name come from idTurma and are shared with every ImprimeMapa
            ' call in this run.
            _niveis = sTurma.VerificaAnoTurmaPelaTurma(idTurma)
            _ciclo = sTurma.DaNivelEnsinoTurma(idTurma)
            ' Without progress the pages are built and published in order on the calling thread;
            ' with progress DoFinalWork runs as the task's completion callback.
            If Not comProgress Then
                PrintMassiveData(objs)
                DoFinalWork(objs)
            Else
                Dim task = New ASyncTask(300, "", Nothing)
                task.Run(AddressOf PrintMassiveData, objs, Sub() DoFinalWork(objs))
            End If
        End If
    End Sub

    ''' <summary>
    ''' Picks which enrollments to print: the whole class, filtered by the fixed code set passed to
    ''' the service and sorted by student name, or the explicit list in its given order. An empty
    ''' list prints nothing.
    ''' </summary>
    Private Sub PrintMassiveData(param As Object)
        Dim objs = CType(param, MyDataEB056)
        If objs.TodosAlunos Then
            For Each aluT In (From x In New TurmaServiceNovoLayout().DaListaAlunosTurma(objs.IDTurma, New Integer() {1, 4, 6, 8})
                                Order By x.NomeAluno)
                objs.PK_Matricula = aluT.FK_Matricula
                ImprimeMapa(objs)
            Next
        ElseIf objs.Matriculas.Count > 0 Then
            For Each idMatricula As Integer In objs.Matriculas
                objs.PK_Matricula = idMatricula
                ImprimeMapa(objs)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Publishes every page added so far; the address-access log is written only when addresses
    ''' were printed.
    ''' </summary>
    Private Sub DoFinalWork(param As MyDataEB056)
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, param.dtoReport.PrePrintConfis.FolhaEmBrancoSeparar)

        If param.ComMorada Then SaveRGPDLog(_encEdus)
    End Sub

    ''' <summary>
    ''' Builds one student's page: loads grade rows for the chosen period or moment, guardian
    ''' details, team appraisal and transition data, then adds the page to the output.
    ''' </summary>
    Private Sub ImprimeMapa(obj As MyDataEB056)
        Dim sTurma = New TurmaService
        Dim sHelper = New InovarServices.GLOBAL_.UtilService
        Dim sHab As New HabilitacaoService
        ' Empty default for the transition record; secondary classes keep it, so the transition
        ' section is hidden for them.
        Dim lteItem As Tuple(Of String, String, Date?) = Tuple.Create(Of String, String, Date?)("", "", Nothing)
        Dim media As Double
        Dim pafCalculo As Double
        Dim mostraECTPAF = obj.MostraFinalFCTPAF
        Dim isSecundario As Boolean = _niveis(NivelEnsino.ESECUNDARIO)
        If Not isSecundario Then
            lteItem = New MatriculaService().ListarAverbamentoDoAluno(obj.PK_Matricula,
                                                                   obj.dtoReport.PrePrintConfis.Periodo)
        End If

        Dim mat = New Matricula(CInt(obj.PK_Matricula))

        Dim strPeriOuMomento = UiExtensions.ToStringPeriodo(obj.dtoReport.PrePrintConfis.Periodo, False)
        Dim idPeriOuMom = obj.dtoReport.PrePrintConfis.Periodo

        Dim dt = New DataTable
        Dim BeginPeriodo, EndPeriodo As Date
        ' With no moment set, dates come from the period and the period list; otherwise the
        ' semester moment supplies the id, name and start and end dates used by the queries below.
        If obj.dtoReport.PrePrintConfis.Momento Is Nothing Then
            Dim dadosPeriodo = Impressao.Helper.BuildDatasPeriodos(obj.dtoReport.PrePrintConfis.Periodo, obj.ListaDatasPeriodos, True)
            BeginPeriodo = dadosPeriodo.DataInicio
            EndPeriodo = dadosPeriodo.DataTermo
            dt = New Impressao.EB056().Listar(isSecundario, _pkTurma, obj.PK_Matricula,
                                            obj.dtoReport.PrePrintConfis.Periodo,
                                            obj.dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_pkTurma),
                                            _comParametros, True, obj.comNotasInternas, obj.comAlineas,
                                            dadosPeriodo.DataTermo, dadosPeriodo.DataMaxSituacaoEF)
        Else
            dt = New Semestres.Relatorios.EB056().Listar(isSecundario, _pkTurma, obj.PK_Matricula,
                                                            obj.dtoReport.PrePrintConfis.Momento,
                                                            obj.dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_pkTurma),
                                                            _comParametros, True, obj.comNotasInternas, obj.comAlineas,
                                                            obj.dtoReport.PrePrintConfis.Momento.Fim)
            idPeriOuMom = obj.dtoReport.PrePrintConfis.Momento.Id
            strPeriOuMomento = SemestresReportsHelper.GetNomeMomento(obj.dtoReport.PrePrintConfis.Momento.Id)
            BeginPeriodo = obj.dtoReport.PrePrintConfis.Momento.Inicio
            EndPeriodo = obj.dtoReport.PrePrintConfis.Momento.Fim
        End If
        ' TFS 11155
        i9.Services.AtividadesExtra.Services.ConsultaService.GetAvaliacaoParaReports(dt, mat.Fk_Aluno, obj.dtoReport.MySession.AnoLectivo.Inteiro,
                                                            idPeriOuMom, BeginPeriodo, EndPeriodo, True,
                                                            "Disciplina", "SinteseDescritiva", "Avaliacao_Qualitativa", "F_Justificadas",
                                                            "F_InJustificadas", "F_Total")

        ' Names for the enrollment's level and its year in the class, used for the level column.
        Dim nivel = New NomeAnoEscolar(mat.Fk_Nivel)
        Dim anoT = New NomeAnoEscolar(mat.Fk_AnoNaTurma)

        Dim nomeEncEdu As String = "", moradaEncEdu As String = "", localidade As String = "",
            localidadeCodigoPostal As String = ""
        ' Guardian postcode text is built as CP4-CP3 Localidade, so parts "A", "B", "C" give "A-B
        ' C"; the separate locality field stays empty.
        Dim dadosEE = New MatriculaService().DaDadosEncarregadoEducacao(mat.Fk_EncarregadoEducacao)
        nomeEncEdu = dadosEE.Nome
        moradaEncEdu = dadosEE.Residencia
        localidadeCodigoPostal = dadosEE.CP4 & "-" & dadosEE.CP3 & " " & dadosEE.Localidade
        ' Collected for every student even when addresses are hidden; DoFinalWork logs it only
        ' when ComMorada is set.
        _encEdus.Add(dadosEE)

        Dim AlineaTotal As String = ""
        ' The sub-item summary is read from the first row only; an empty table leaves it blank.
        If dt.Rows.Count > 0 Then
            AlineaTotal = InovarMais.Core.Extensions.Data.DataRows.[Try](dt.Rows(0), "Alinea")
        End If

        Dim equipa = New ProfessorService().DaEquipaPedagogicaSinteses(mat.Pk_Matricula, idPeriOuMom)
        ' When the enrollment now belongs to another class, its order number is looked up within
        ' the printed class instead.
        Dim numOrdemTurma = If(mat.Fk_Turma <> _pkTurma, TurmaServiceNovoLayout.DataOrdemMatriculaTurma(_pkTurma, obj.PK_Matricula), mat.NumeroOrdemTurma)
        ' First-cycle classes show "--"; other classes show the level, and with the level-and-year
        ' option it becomes level/year, so "X" and "Y" give "X/Y".
        Dim niv As String = If(_niveis(NivelEnsino.Basico_1_Ciclo) OrElse _niveis(NivelEnsino.Basico_1_Ciclo_ATIVIDADES_C_N_E), "--", nivel.Designacao)
        If obj.dtoReport.PrePrintConfis.ImprimirNivelAno Then
            niv = If(_niveis(NivelEnsino.Basico_1_Ciclo) OrElse _niveis(NivelEnsino.Basico_1_Ciclo_ATIVIDADES_C_N_E), "--", nivel.Designacao & "/" & anoT.Designacao)
        End If
        Dim dadosAluno = New InovarServices.GLOBAL_.AlunoService().GetIdentificacaoSimples(mat.Fk_Aluno)

        ' NProcesso and Configuracao.NumeroAluno use the same test: option 0 prints the school
        ' process number, any other value prints the class order number.
        Dim builder As New Relatorios.Alunos.EB056.Construtor() With {
                                                                        .Alineas = AlineaTotal,
                                                                        .NomeAluno = dadosAluno.Nome,
                                                                        .Ano = sTurma.DaNomeAnoTurmaFormatado(_pkTurma),
                                                                        .AnoLetivo = obj.dtoReport.MySession.AnoLectivo.Texto,
                                                                        .ApreciacaoGlobal = If(String.IsNullOrWhiteSpace(equipa.ApreciacaoGlobal), "", equipa.ApreciacaoGlobal),
                                                                        .CursoEcoFinanciado = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(_pkTurma),
                                                                        .CicloEnsino = _ciclo,
                                                                        .CodigoPostalEE = localidadeCodigoPostal,
                                                                        .EncEducacao = nomeEncEdu,
                                                                        .IDRelatorio = NomeReduzidoRelatorio,
                                                                        .LocalidadeEE = localidade,
                                                                        .MedidasApoio = If(String.IsNullOrWhiteSpace(equipa.MedidasApoio), "", equipa.MedidasApoio),
                                                                        .MoradaEE = moradaEncEdu,
                                                                        .Nivel = niv,
                                                                        .NProcesso = If(CInt(obj.dtoReport.PrePrintConfis.NumeroAluno) = 0, CStr(dadosAluno.Processo), CStr(numOrdemTurma)),
                                                                        .Periodo = strPeriOuMomento,
                                                                        .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(mat.Fk_Nivel),
                                                                        .Transita = lteItem.Item2 & If(sHelper.EData(lteItem.Item3), " - " & lteItem.Item3, ""),
                                                                        .Turma = sTurma.DaDesignacaoTurma(_pkTurma)
                                                                        }


        ' Continuous printing turns off keeping each subject on one page, and the transition
        ' section shows only when transition text exists.
        Dim rep = New Relatorios.Alunos.EB056(builder, New Relatorios.Alunos.EB056.Configuracao() With {
                                                        .MostraAvaliacaoGlobal = obj.dtoReport.PrePrintConfis.ComAvaliacoesGlobais,
                                                        .MostraDominio = obj.dtoReport.PrePrintConfis.MostraDominio,
                                                        .MostraNotaDominio = obj.dtoReport.PrePrintConfis.MostraNotaDoDominio,
                                                        .MostraTransita = lteItem.Item2 <> "",
                                                        .DisciplinaNaMesmaPagina = Not obj.dtoReport.PrePrintConfis.ImpressaoContinua,
                                                        .NumeroAluno = If(CInt(obj.dtoReport.PrePrintConfis.NumeroAluno) = 0, Relatorios.Alunos.Enums.NumeroAluno.Escola, Relatorios.Alunos.Enums.NumeroAluno.Ordem),
                                                        .MostraMorada = obj.ComMorada,
                                                        .MostraAvaliacaoECTPAF = mostraECTPAF
                                                    })
        ' ECT and PAF grades are read only for a last-year combined-cycle class in the third
        ' period with the option on; otherwise they stay 0.
        If (isCEF AndAlso isUltimoAno AndAlso is3Periodo AndAlso mostraECTPAF) Then
            media = (sHab.Get_NotaECT(mat.Pk_Matricula))
            pafCalculo = sHab.DaNotaPAFAlunoTurma(mat.Pk_Matricula)
        End If
        ' A zero ECT or PAF value, whether unfetched or real, prints as "--".
        rep.AddSource(dt, If(media = 0, "--", media.ToString()), If(pafCalculo = 0, "--", pafCalculo.ToString))
        ' Global assessments are added only when that option was chosen.
        If obj.dtoReport.PrePrintConfis.ComAvaliacoesGlobais Then
            rep.AddSourceToAvaliacaoGlobal(obj.dtoReport.GetAvaliacaoGlobal(mat.Pk_Matricula, idPeriOuMom, False))
        End If

        ' The page is only collected here; DoFinalWork publishes it.
        AddPage(rep, _tipo, False)
    End Sub

    ''' <summary>
    ''' Registers the report name with the user's entity for the access log and starts a new
    ''' guardian list for this run.
    ''' </summary>
    Private Sub SetDadosRGPD(ByVal entidadeUser As RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
        _encEdus = New List(Of DTOEncEducacao)
    End Sub

    ''' <summary>
    ''' Records that the guardian address field was shown, once for each collected guardian.
    ''' </summary>
    Private Sub SaveRGPDLog(ByVal encEdus As IEnumerable(Of DTOEncEducacao))
        RGPD_SaveLog(
            InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.MatriculaEncEducacao),
            {"Morada"}.ToList())
    End Sub

    ''' <summary>
    ''' Communications entry point: clears earlier pages and output, forces single-student printing
    ''' with global assessments, and prints synchronously using the DTOReport's session.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean,
                                 idMatricula As Integer, idAluno As Integer, idTurma As Integer,
                                 dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        _pkTurma = idTurma

        SetDadosRGPD(dtoR.GetEntidadeUtilizador())
        _showWarning = False
        _comParametros = True
        ' The flags are set on the DTOReport's options and again on whichever object is used, so
        ' preset options are changed in place too.
        dtoR.PrePrintConfis.TodosAlunos = False
        dtoR.PrePrintConfis.ComAvaliacoesGlobais = True

        Dim opcoes As PrePrintDTO = If(options, dtoR.PrePrintConfis)
        opcoes.TodosAlunos = False
        opcoes.ComAvaliacoesGlobais = True

        ' Synchronous run, so pages are published before this method returns; dtoR is reused so
        ' its session feeds ImprimeMapa.
        Imprime(idMatricula, idTurma, {idMatricula}.ToList(), opcoes, False, dtoR)
    End Sub
End Class
