' Generates a per-student report of how effective the measures were in each discipline for a
' chosen term, one page per student, then publishes the pages as a single output. In the
' interactive path, Print validates the session, opens the PrePrint options dialog, and the dialog
' calls back Print(conf). That overload gathers the students, runs PrintMassiveData in an
' ASyncTask and hands SendReport to it as the follow-up. PrintComunicacoes generates a report for
' one student synchronously as Zip. The fields _send, _tipo and _pdf carry state between these
' steps, so they must be set before GenerateRpts and SendReport run.
Imports MyMsg = i9.ToastrWarningCodes

Imports DL54
Imports EnsinoBasico.Vars
Imports EnsinoBasico.Comportamento
Imports i9.Reports.EnsinoBasico.DL54.Reports
Imports InovarMais.Core.Shared

Public Class EB209L
    Inherits ButtonTelerik
    Implements IAmReportButton, IAmReportComunicacoes

    ''' <summary>
    ''' Defaults to True. Print(send) and the communications path overwrite it, and SendReport reads
    ''' it when publishing.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Only SendReport assigns a result here. The communications path clears it first, so a run
    ''' that finds no student leaves it Nothing.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Holds the format from the dialog, or Zip in the communications path. AddPage and
    ''' PublishWithFileName both read it.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _isProfissional As Boolean
    ''' <summary>
    ''' When True, a class must be selected and the dialog offers the all-students option.
    ''' </summary>
    Private _opcaoTodosAlunos As Boolean = True

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(ByVal isProfissional As Boolean, Optional ByVal comOpcaoTodosAlunos As Boolean = True)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB209L")
        ButtonToolTip = "DL 54: Avaliação da eficácia das medidas"
        _isProfissional = isProfissional
        _opcaoTodosAlunos = comOpcaoTodosAlunos
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum member is first set to False so the dictionary has a key for each one.
            ' Then only the four data kinds this report uses are switched on.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each sit As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d.Item(sit) = False
            Next
            d.Item(ReportDataNeeded.TurmasRegularEProfissional) = True
            d.Item(ReportDataNeeded.Turma) = True
            d.Item(ReportDataNeeded.Aluno) = True
            d.Item(ReportDataNeeded.Alunos) = True
            Return d
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property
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
    ''' Stores the send flag and then opens the dialog. The flag is only used later, by SendReport,
    ''' after the asynchronous generation ends.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub Print()
        Dim sessao = SessionHelper.GetFromSession()
        ' With the all-students option on, a selected class is enough to go on. The ElseIf is then
        ' skipped, so a class of 5 with student id 0 still opens the dialog. Without that option,
        ' a zero student or enrollment id is accepted only if some enrollments were already
        ' picked.
        If _opcaoTodosAlunos AndAlso sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        ElseIf UiExtensions.IsIn(0, {sessao.Report.FK_Aluno, sessao.Report.FK_Matricula}) Then
            If sessao.Report.Matriculas.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Return
            End If
        End If

        ' The format option comes first. If the school uses semesters that year, the dialog asks
        ' for a moment, otherwise for a period. GetMomento later reads whichever of the two was
        ' filled.
        Dim listaOpcoes = {
            Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
            If(SingularCases.EscolaUsaSemestres(sessao.AnoLectivo.Inteiro),
               Tuple.Create(PrePrint.Opcao.Momentos, New Object() {False, sessao.Report.AppItemTurma}),
               Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}))}.ToList()

        ' Yes/no option made of a label, a setter that copies the answer into ComObservacoes, and
        ' True as the default.
        listaOpcoes.Add(Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Incluir observações",
                                    New Action(Of Boolean, PrePrintDTO)(Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.ComObservacoes = x), True}))

        If _opcaoTodosAlunos Then
            listaOpcoes.Add(Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}))
        End If

        listaOpcoes.Add(Tuple.Create(PrePrint.Opcao.MostraLogotipoRodape, New Object() {"Mostrar logótipo de financiamento no rodapé"}))

        ' The dialog calls back the Print(conf) overload with the chosen options.
        PrePrint.Open(AddressOf Print, listaOpcoes.ToArray)
    End Sub
    Private Sub Print(ByVal conf As PrePrintDTO)
        Dim sessao = SessionHelper.GetFromSession()
        Dim appConfigs = ApplicationHelper.GetFromApplication()
        ' Stored on the instance because GenerateRpts and SendReport run later inside the async
        ' task and read the field, not conf.
        _tipo = conf.Formato

        Dim mom = GetMomento(conf)
        Dim data = PreencheDadosComuns(sessao.Report.FK_Turma, sessao.Report.AppItemTurma, sessao.AnoLectivo.Inteiro, sessao.AnoLectivo.Texto, conf.MostraLogotipoRodape, mom.Item1, mom.Item2, conf.ComObservacoes, appConfigs.Config.NumPautaTurmaProcesso)

        ' The class roster is fetched once and serves both branches. In the selected-students
        ' branch it also filters out enrollments that are not in this class.
        Dim alunos = Global.DL54.DL54_Service_PorAplicacao.GetAlunosTurma(sessao.Report.AppItemTurma, sessao.Report.FK_Turma)
        If conf.TodosAlunos Then
            data.Alunos = alunos.Select(Function(a) New MyData.Aluno(a.IdAluno, a.IdMatricula, a.Nome, a.Processo, a.NumeroOrdem)).ToList()
        Else

            ' Puts the currently selected student into the session's selection, keyed by
            ' enrollment id. An existing entry is overwritten, not duplicated. This changes the
            ' shared session.
            sessao.Report.Matriculas(sessao.Report.FK_Matricula) = sessao.Report.FK_Aluno
            InovarServices.EnsinoBasico.UtilService.HashProcessosENomesAlunos(sessao.Report.Matriculas.Values.ToList())

            data.Alunos = New List(Of MyData.Aluno)
            ' Students follow the enumeration order of Matriculas. Enrollments missing from the
            ' roster are dropped without a warning.
            For Each kvp In sessao.Report.Matriculas
                Dim idMatric = kvp.Key

                Dim a = alunos.Find(Function(x) x.IdMatricula = idMatric)
                If a IsNot Nothing Then
                    data.Alunos.Add(New MyData.Aluno(a.IdAluno, a.IdMatricula, a.Nome, a.Processo, a.NumeroOrdem))
                End If
            Next
        End If

        ' PrintMassiveData receives data and adds the pages. SendReport is passed as the step that
        ' publishes them.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf PrintMassiveData, data, AddressOf SendReport)
    End Sub
    ''' <summary>
    ''' data arrives as Object through the async task and is cast back. Pages accumulate across
    ''' students, one GenerateRpts call each.
    ''' </summary>
    Private Sub PrintMassiveData(ByVal param As Object)
        Dim obj = CType(param, MyData)
        For Each a In obj.Alunos
            GenerateRpts(obj, a.IdAluno, a.IdMatric, a.Nome, a.Processo, a.Ordem)
        Next
    End Sub
    Private Sub SendReport()
        ' Publishes every page added so far, using the stored format and send flag.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio)
    End Sub
    Private Sub GenerateRpts(ByVal conf As MyData, ByVal idAluno As Integer, ByVal idMatricula As Integer, ByVal nomeAluno As String, ByVal processo As Integer, ByVal nOrdem As Integer)
        Dim disciplinasAno As List(Of Global.DL54.DL54_DisciplinaComNome) = Global.DL54.DL54_Service_PorAplicacao.GetDisciplinasAlunoMatriculado(conf.Aplicacao, idMatricula, False)
        Dim avaliacoes As List(Of DL54_AvaliacaoDisciplina) = DL54_AvaliacaoMedidasService.GetAvaliacoesPorAluno(conf.Aplicacao, conf.IdTurma, idAluno, conf.IdMomento)

        Dim formulas As New List(Of Relatorios.Alunos.EB209l.Formula)
        For Each disc In disciplinasAno
            ' Disciplines are matched with IsEqual, with a flag that is true only for the
            ' profissional application.
            Dim avaliacao = avaliacoes.Find(Function(x) x.Disciplina.IsEqual(disc.Disciplina, conf.Aplicacao = AppItem.profissional))
            ' A discipline gives a row only when an assessment exists and TemAvaliacao reports
            ' content. Observations are copied only when requested.
            If avaliacao IsNot Nothing AndAlso avaliacao.Avaliacao IsNot Nothing AndAlso avaliacao.Avaliacao.TemAvaliacao() Then
                Dim f As New Relatorios.Alunos.EB209l.Formula
                f.Disciplina = disc.NomeExtenso
                f.Avaliacao = avaliacao.Avaliacao.EficaciaMedidas.Descricao
                If conf.ComObservacoes Then f.Observacoes = avaliacao.Avaliacao.Obs
                formulas.Add(f)
            End If
        Next

        ' A student without rows gets no page at all. If no student has rows, SendReport publishes
        ' with no pages added.
        If formulas.Any Then
            Dim configuracao = New Relatorios.Alunos.EB209l.Configuracao
            configuracao.MostraMorada = False
            configuracao.MostraLogotipoRodape = conf.MostraLogotipoRodape
            ' The NumeroProcesso setting picks the identifier. For example, processo 1234 and
            ' order 7 print as "1234" when it is True and as "7" otherwise.
            configuracao.NumeroAluno = If(conf.NumeroProcesso,
                                          Relatorios.Alunos.Enums.NumeroAluno.N_Processo,
                                          Relatorios.Alunos.Enums.NumeroAluno.Numero)

            Dim construtor = New Relatorios.Alunos.EB209l.Construtor With {
                .AnoLetivo = conf.AnoLetivoTexto,
                .NomeAluno = nomeAluno,
                .NProcesso = If(conf.NumeroProcesso, processo.ToString(), nOrdem.ToString()),
                .Turma = conf.NomeTurma,
                .Periodo = conf.Momento,
                .IDRelatorio = conf.IDRelatorio
            }
            Dim report As New Relatorios.Alunos.EB209l(construtor, configuracao)
            report.AddSource(formulas)

            AddPage(report, _tipo)
        End If
    End Sub

    ''' <summary>
    ''' Builds the context shared by every student in a run. The class name comes from the
    ''' profissional service or from the basic-education service, depending on app. IDRelatorio
    ''' reuses the button text, and AnoTurma is left unset.
    ''' </summary>
    Private Function PreencheDadosComuns(ByVal idTurma As Integer, ByVal app As AppItem, ByVal anoLetivo As Integer, ByVal anoLetivoTexto As String, ByVal mostraLogotipoRodape As Boolean, ByVal idMomento As Integer, ByVal nomeMomento As String, ByVal comObservacoes As Boolean, numeroProcesso As Boolean) As MyData
        Dim nomeTurma = ""
        If app = AppItem.profissional Then
            nomeTurma = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(idTurma, False)
        Else
            nomeTurma = New InovarServices.EnsinoBasico.TurmaService().DaNomeTurmaComAno(idTurma)
        End If

        Dim data = New MyData With {
            .Aplicacao = app,
            .AnoLetivo = anoLetivo,
            .AnoLetivoTexto = anoLetivoTexto,
            .IDRelatorio = ButtonText,
            .IdTurma = idTurma,
            .NomeTurma = nomeTurma,
            .MostraLogotipoRodape = mostraLogotipoRodape,
            .IdMomento = idMomento,
            .Momento = nomeMomento,
            .ComObservacoes = comObservacoes,
            .NumeroProcesso = numeroProcesso
        }
        Return data
    End Function
    ''' <summary>
    ''' Set through SetPreConfigs. PrintComunicacoes reads only its ComObservacoes, which overrides
    ''' the value in dtoR when present.
    ''' </summary>
    Private options As PrePrintDTO
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) _
        Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clears pages, the previous result and the warning state so nothing from an earlier run
        ' leaks in. It also forces Zip.
        Me.ClearPages()
        _pdf = Nothing
        _send = send
        _tipo = DownloadContentType.Zip
        Me.HideWarningMessage()

        Dim comObservacoes = dtoR.PrePrintConfis.ComObservacoes
        If Me.options IsNot Nothing Then
            comObservacoes = Me.options.ComObservacoes
        End If

        Dim session = dtoR.MySession.AnoLectivo
        ' The term always comes from dtoR.PrePrintConfis, even when options was set.
        Dim mom = GetMomento(dtoR.PrePrintConfis)
        Me.PrintComunicacoesImplementation(
        send, idMatricula, idAluno, idTurma, session.Inteiro, session.Texto, mom.Item1, mom.Item2, comObservacoes, dtoR.MyApp.Config.NumPautaTurmaProcesso)
    End Sub
    ''' <summary>
    ''' Repeats the reset so it can also be called directly. The application is chosen from
    ''' _isProfissional, and the footer logo is always off.
    ''' </summary>
    Public Sub PrintComunicacoesImplementation(send As Boolean, idMatricula As Integer,
                                               idAluno As Integer, idTurma As Integer,
                                               anoLetivo As Integer, anoLetivoTexto As String,
                                               idMomento As Integer, momento As String,
                                               comObservacoes As Boolean, numeroProcesso As Boolean)
        Me.ClearPages()
        _pdf = Nothing
        _send = send
        _tipo = DownloadContentType.Zip
        Me.HideWarningMessage()

        Dim aplicacao = If(_isProfissional, AppItem.profissional, AppItem.EB2_3)
        Dim data = Me.PreencheDadosComuns(idTurma, aplicacao, anoLetivo, anoLetivoTexto, False, idMomento, momento, comObservacoes, numeroProcesso)

        ' Looks up the single student's process number and name. If the student is missing,
        ' nothing is generated or published and _pdf stays Nothing. Item1 is passed as the process
        ' and Item2 as the name.
        Dim processoEOrdem = InovarServices.EnsinoBasico.UtilService.HashProcessosENomesAlunos({idAluno})
        If processoEOrdem.ContainsKey(idAluno) Then
            Dim nOrdem = InovarServices.EnsinoBasico.MatriculaService.GetNumeroOrdem(aplicacao, idMatricula, idTurma)
            Dim up = processoEOrdem(idAluno)
            GenerateRpts(data, idAluno, idMatricula, up.Item2, up.Item1, nOrdem)
            Me.SendReport()
        End If
    End Sub

    ''' <summary>
    ''' A moment, when set, wins over the period: its id is used and its name comes from
    ''' SemestresReportsHelper. Otherwise the period value serves as the id and its string form as
    ''' the name. For example, a period of 2 gives id 2 and that period's text.
    ''' </summary>
    Private Function GetMomento(ByVal conf As PrePrintDTO) As Tuple(Of Integer, String)
        Dim nomePeriodo As String
        Dim idPeriodo As Integer
        If conf.Momento IsNot Nothing Then
            nomePeriodo = SemestresReportsHelper.GetNomeMomento(conf.Momento.Id)
            idPeriodo = conf.Momento.Id
        Else
            nomePeriodo = conf.Periodo.ToStringPeriodo(False)
            idPeriodo = conf.Periodo
        End If
        Return Tuple.Create(idPeriodo, nomePeriodo)
    End Function

    ''' <summary>
    ''' Per-run context passed from PreencheDadosComuns through the async task into GenerateRpts. It
    ''' is read-only once built.
    ''' </summary>
    Private Class MyData
        Public Property Alunos As List(Of MyData.Aluno)
        Public Property IdTurma As Integer
        Public Property IdMomento As Integer
        Public Property Momento As String
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property IDRelatorio As String
        Public Property NomeTurma As String
        Public Property AnoTurma As String
        Public Property Aplicacao As AppItem
        Public Property MostraLogotipoRodape As Boolean
        Public Property ComObservacoes As Boolean
        Public Property NumeroProcesso As Boolean
        ''' <summary>
        ''' Both the process number and the class order number are kept, so GenerateRpts can pick
        ''' one according to NumeroProcesso.
        ''' </summary>
        Public Class Aluno
            Public Property IdAluno As Integer
            Public Property IdMatric As Integer
            Public Property Nome As String
            Public Property Processo As Integer
            Public Property Ordem As Integer
            Public Sub New(ByVal idAluno As Integer, ByVal idMatric As Integer,
                           ByVal nome As String, ByVal processo As Integer, ByVal ordem As Integer)
                Me.IdAluno = idAluno
                Me.IdMatric = idMatric
                Me.Nome = nome
                Me.Processo = processo
                Me.Ordem = ordem
            End Sub
        End Class
    End Class
End Class
