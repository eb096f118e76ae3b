' Builds a per-student descriptive synthesis report, either from a report button or on demand for
' communications. On click, Print checks that a class is selected and opens a pre-print dialog.
' The dialog calls Generate, which runs ImprimeTurma (the whole class) or Imprime (the session's
' selected enrolments) on an async task, with Finish as the completion step that publishes the
' pages into PDF. PrintComunicacoes skips the dialog and renders one enrolment synchronously. Both
' paths send each student through ImprimeMapa, which gathers grades, pedagogical team notes and
' progression text and adds one page.
Imports InovarDal
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Web.Extensions
Imports InovarServices
Imports InovarServices.Culture
Imports InovarServices.EnsinoBasico
Imports EB = InovarServices.EnsinoBasico
Imports Relatorios.Alunos

Public Class EB003
    Inherits ButtonTelerik
    Implements IAmReportButton, IAmReportComunicacoes

    ''' <summary>
    ''' Set at each entry point, Print or PrintComunicacoes, before any report work starts.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Passed to PublishWithFileName in Finish; it is True by default and overwritten by
    ''' Print(send) and PrintComunicacoes.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the output of the last Finish; PrintComunicacoes resets it to Nothing before
    ''' rendering, so a failed run does not leave an earlier document here.
    ''' </summary>
    Private _PDF() As Byte
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property
    ''' <summary>
    ''' When True (the default), Print adds the global evaluation and domain grade options to the
    ''' dialog, and ImprimeMapa passes the flag to both data listers.
    ''' </summary>
    Private _comParametros As Boolean = True
    ''' <summary>
    ''' Set by SetPreConfigs; only PrintComunicacoes reads it, because Print declares a local of the
    ''' same name that shadows this field.
    ''' </summary>
    Private options As PrePrintDTO
    ''' <summary>
    ''' True on the interactive Print path and False in PrintComunicacoes; the print loops call
    ''' HideWarningMessage only while it is False.
    ''' </summary>
    Private _showWarning As Boolean

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB003")
        ButtonToolTip = "Síntese Descritiva" ' formerly known as Informação Qualitativa'
        SetActionToPrintClick(AddressOf Print)
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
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
    ''' Pairs the DTOReport, which carries the session and pre-print settings, with the teacher
    ''' title shown on each page; a single instance is shared by every student in a run.
    ''' </summary>
    Class MyDTO
        Property TituloDocente As String
        Property dtoReport As DTOReport

        Sub New()
            dtoReport = New DTOReport
        End Sub
        Sub New(dto As DTOReport)
            dtoReport = dto
        End Sub

    End Class

    Public ReadOnly Property NiveisEnsino() As EB.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {EB.NivelEnsino.PreEscolar, EB.NivelEnsino.CATL, EB.NivelEnsino.Primario,
                    EB.NivelEnsino.SegundoCiclo, EB.NivelEnsino.TerceiroCiclo, EB.NivelEnsino.ProfissionalL1, EB.NivelEnsino.ProfissionalL2}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts at False and only class, student and school year are
    ''' then marked as required, so enum members added later default to not needed.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(need) = False
            Next

            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Aluno) = True
            data(ReportDataNeeded.AnoLectivo) = True
            Return data
        End Get
    End Property

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private Sub Print()
        _showWarning = True
        _mysession = SessionHelper.GetFromSession()
        ' Without a selected class there is nothing to list, so a warning is shown and the dialog
        ' never opens.
        If _mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        Dim lsoptions = {PrePrint.Opcao.Data, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC,
                          PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.Alinea, PrePrint.Opcao.FolhaEmBrancoSeparar}
        ' Slot 0 becomes the period selector: moment for schools using semesters in the current
        ' school year, classic term otherwise.
        lsoptions(0) = If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro), PrePrint.Opcao.Momento, PrePrint.Opcao.Periodo)
        Dim options = lsoptions.ToList()

        If _comParametros Then
            options.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
            options.Add(PrePrint.Opcao.DominiosNotas)
        End If

        PrePrint.Open(AddressOf Generate, options.ToArray)
    End Sub

    ''' <summary>
    ''' Runs when the dialog returns; it wraps the chosen settings in a fresh MyDTO and gives the
    ''' per-student work to an ASyncTask.
    ''' </summary>
    Private Sub Generate(data As PrePrintDTO)
        Dim reportDTO = New MyDTO()
        reportDTO.dtoReport.PrePrintConfis = data
        Dim tituloDocente = UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(reportDTO.dtoReport.MySession.Report.FK_Turma).Fk_Ano)
        reportDTO.TituloDocente = tituloDocente
        Dim asyn = New ASyncTask(300, "", Nothing)
        ' The two conditions are opposites, so exactly one run starts: the whole class or the
        ' selected enrolments.
        If reportDTO.dtoReport.PrePrintConfis.TodosAlunos Then asyn.Run(Sub() ImprimeTurma(reportDTO), Sub() Finish(reportDTO))
        If Not reportDTO.dtoReport.PrePrintConfis.TodosAlunos Then asyn.Run(Sub() Imprime(reportDTO), Sub() Finish(reportDTO))
    End Sub

    ''' <summary>
    ''' Reads the teacher title again, then renders one page per student listed for the session's
    ''' class, sorted by student name.
    ''' </summary>
    Private Sub ImprimeTurma(data As MyDTO)
        Dim tituloDocente = UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(data.dtoReport.MySession.Report.FK_Turma).Fk_Ano)
        data.TituloDocente = tituloDocente

        For Each Aluno In New TurmaServiceNovoLayout().DaListaAlunosTurma(data.dtoReport.MySession.Report.FK_Turma, False).OrderBy(
                Function(x) x.NomeAluno)
            ImprimeMapa(Aluno.PK_Aluno, Aluno.FK_Matricula, data.dtoReport.MySession.Report.FK_Turma, data)
        Next
        If Not _showWarning Then HideWarningMessage()
    End Sub

    Private Sub Imprime(data As MyDTO)
        Dim matriculas = data.dtoReport.MySession.Report.Matriculas
        'Adds current Matricula, to ensure reports of students progressão & transferidos
        matriculas(data.dtoReport.MySession.Report.FK_Matricula) = data.dtoReport.MySession.Report.FK_Aluno


        For Each i In matriculas
            ' Entries whose student or enrolment is 0 are skipped; for example, an unset current
            ' enrolment stored under key 0 produces no page.
            If UiExtensions.IsIn(0, {i.Value, i.Key}) Then Continue For
            ImprimeMapa(i.Value, i.Key, data.dtoReport.MySession.Report.FK_Turma, data)
        Next
        If Not _showWarning Then HideWarningMessage()
    End Sub

    ''' <summary>
    ''' The Globals-based services are created per student, so each page repeats its own lookups.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, data As MyDTO)
        Dim NivelEnsino = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)
        Dim globalUtilService = New GLOBAL_.UtilService()
        Dim turmaService = New TurmaService()

        ' The default progression text is the enrolment's mention in this class; the blocks below
        ' may replace it in turn, with Angola applied last.
        Dim transita = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)

        ' For classes whose year id is 14, 15 or 16, a matching AvaliacaoMatriculaTurma row with a
        ' nonzero evaluation link replaces the mention with that evaluation; no row, or a link of
        ' 0, keeps the earlier value.
        If New DALENSINOBASICO.Turma(pkTurma).Fk_Ano.IsIn({14, 15, 16}) Then
            Dim matTur = DALENSINOBASICO.DB.Select() _
                .From(DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .ExecuteSingle(Of DALENSINOBASICO.AvaliacaoMatriculaTurma)()

            If matTur IsNot Nothing AndAlso matTur.Fk_AvaliacaoMatricula <> 0 Then
                transita = New DALENSINOBASICO.AvaliacaoMatricula(matTur.Fk_AvaliacaoMatricula).Avaliacao
            End If
        End If


        'Averbamento
        If Culture.GetCountry = Culture.Country.Angola Then
            ' In Angola the progression text becomes the description of the annotation computed
            ' for the chosen period, overriding both earlier values.
            Dim averb = (New Angola.CalculoDeAverbamentosAngola().GetAverbamento _
                          (pkMatricula, pkTurma, data.dtoReport.PrePrintConfis.periodo, Angola.AverbAngola.MPPT))
            transita = averb.GetDescription
        End If

        Dim CalculaAulasPelosSumarios = data.dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        ' Decimal grades are requested only when the country is Angola.
        Dim NotasDecimais = Culture.GetCountry = Culture.Country.Angola
        Dim nomePeriodo As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, data.dtoReport.PrePrintConfis.Periodo)
        ' The progression box shows only for term 3; the Momento branch recomputes this from the
        ' moment's classic term.
        Dim MostraTransita As Boolean = data.dtoReport.PrePrintConfis.periodo = 3

        Dim DadosAluno = New DataTable

        ' No moment selects the classic-term lister, otherwise the semester lister is used.
        ' Periodo is then overwritten with the moment id, so the team lookup and global evaluation
        ' below use it. PrePrintConfis is shared across the run, so this write carries over to
        ' later students.
        If data.dtoReport.PrePrintConfis.Momento Is Nothing Then
            DadosAluno = New Impressao.EB003().Listar(pkMatricula, data.dtoReport.PrePrintConfis.periodo, pkTurma,
                                                    CalculaAulasPelosSumarios, _comParametros, True, NotasDecimais, False, data.dtoReport.PrePrintConfis.Alineas)
        Else
            DadosAluno = New Semestres.Relatorios.EB003().Listar(pkMatricula, data.dtoReport.PrePrintConfis.Momento, pkTurma,
                                       CalculaAulasPelosSumarios, _comParametros, True, NotasDecimais, False, data.dtoReport.PrePrintConfis.Alineas)
            nomePeriodo = SemestresReportsHelper.GetNomeMomento(data.dtoReport.PrePrintConfis.Momento.Id)
            MostraTransita = data.dtoReport.PrePrintConfis.Momento.PeriodoClassico = 3
            data.dtoReport.PrePrintConfis.Periodo = data.dtoReport.PrePrintConfis.Momento.Id
        End If

        Dim equipaST = New ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, data.dtoReport.PrePrintConfis.periodo)

        Dim nome_aluno = New AlunoService().ListarNomeAluno(pkAluno)

        Dim alineas = ""
        ' Alinea is read from the first row only; an empty table leaves it as an empty string.
        If DadosAluno.Rows.Count > 0 Then
            alineas = DadosAluno.Rows(0).Try("Alinea")
        End If

        ' Header fields are looked up per student. The layout flags mirror the dialog choices, and
        ' subjects stay on one page only when continuous printing is off.
        Dim myReport = New Global.Relatorios.Alunos.EB003(New Global.Relatorios.Alunos.EB003.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio,
                                                              .CicloEnsino = NivelEnsino,
                                                              .AnoLetivo = data.dtoReport.MySession.AnoLectivo.Texto,
                                                              .Periodo = nomePeriodo,
                                                              .NomeAluno = nome_aluno,
                                                              .Ano = turmaService.DaNomeAnoTurma(pkTurma),
                                                              .Turma = turmaService.DaDesignacaoTurma(pkTurma),
                                                              .Alineas = alineas,
                                                              .MedidasApoio = equipaST.MedidasApoio,
                                                              .ApreciacaoGlobal = equipaST.ApreciacaoGlobal,
                                                              .TituloDocente = data.TituloDocente,
                                                              .Transita = transita},
                                                 New Global.Relatorios.Alunos.EB003.Configuracao() With {.MostraTransita = MostraTransita,
                                                                                .MostraNotaDominio = data.dtoReport.PrePrintConfis.MostraNotaDoDominio,
                                                                                .MostraDominio = data.dtoReport.PrePrintConfis.MostraDominio,
                                                                                .MostraAvaliacaoGlobal = data.dtoReport.PrePrintConfis.ComAvaliacoesGlobais,
                                                                                .DisciplinaNaMesmaPagina = Not data.dtoReport.PrePrintConfis.ImpressaoContinua})

        ' A Titulo column is added and every row gets the same title so the layout can bind it;
        ' the school whose NIF matches the fixed value gets a different wording.
        DadosAluno.Columns.Add("Titulo", GetType(String))
        DadosAluno.AcceptChanges()
        Dim ReportTitle As String

        ReportTitle = If(data.dtoReport.MyApp.Escola.NIF = "600025438", "Instrumentos de avaliação", "Síntese descritiva")

        For Each row As DataRow In DadosAluno.Rows
            row("Titulo") = ReportTitle
        Next

        DadosAluno.AcceptChanges()

        myReport.AddSource(DadosAluno)
        If data.dtoReport.PrePrintConfis.ComAvaliacoesGlobais Then
            myReport.AddSourceToAvaliacaoGlobal(data.dtoReport.GetAvaliacaoGlobal(pkMatricula, data.dtoReport.PrePrintConfis.Periodo, False))
        End If
        ' Pages accumulate across the student loop and are published together by Finish.
        AddPage(myReport, data.dtoReport.PrePrintConfis.Formato, False)

        DadosAluno.Dispose()
    End Sub

    Private Sub Finish(data As MyDTO)
        ' Publishes every page added since the last clear under the short report name and keeps
        ' the bytes for the PDF property.
        _PDF = PublishWithFileName(_send, data.dtoReport.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub
    ''' <summary>
    ''' Synchronous single-student path. It clears earlier pages and PDF, adopts the caller's
    ''' session, hides the warning, renders one page and publishes it straight away.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _PDF = Nothing
        _send = send

        'code for communication/comunicacao reports
        _mysession = dtoR.MySession
        _showWarning = False
        HideWarningMessage()

        ' Without preconfigured options, domain and domain grade columns are switched off directly
        ' on the caller's settings object.
        If options Is Nothing Then
            dtoR.PrePrintConfis.MostraDominio = False
            dtoR.PrePrintConfis.MostraNotaDoDominio = False
        End If

        Dim reportDTO = New MyDTO(dtoR)
        ' Preconfigured options, when present, replace the caller's settings as a whole rather
        ' than being merged into them.
        reportDTO.dtoReport.PrePrintConfis = If(options, dtoR.PrePrintConfis)
        Dim tituloDocente = UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(idTurma).Fk_Ano)
        reportDTO.TituloDocente = tituloDocente

        ImprimeMapa(idAluno, idMatricula, idTurma, reportDTO)
        Finish(reportDTO)

    End Sub

End Class
