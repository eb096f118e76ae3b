' Builds a PDF of each student's assessments across the school year for one class, one section per
' student, either from the button's options dialog or from the communications entry points. The
' constructor that takes isProfissional fixes the school year, the semester flag and the service
' helper; GeraReport reads all three. GeraReport first builds the list of disciplines, or of
' modules, for the class. It then passes each selected student to GeraReportAluno, which adds one
' page per student. PublishReport then merges the accumulated pages into _pdf.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions.Collections
Imports InovarProfissionalDAL
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.EB229
Imports InovarDal.DALENSINOBASICO

Imports Relatorios.Alunos.EB229

Public Class EB229
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IAmReportComunicacoes

#Region "Vars"

    ''' <summary>
    ''' Bundles the choices for one print run so that Imprime receives a single value, whether it is
    ''' called after the options dialog or from PrintComunicacoes.
    ''' </summary>
    Private Class MyData
        Public Property IdMatricula As Integer
        Public Property IdTurma As Integer
        Public Property TodosAlunos As Boolean
        Public Property IncluirAlunosSemRegisto As Boolean
        Public Property DTOReport As DTOReport

        Public Sub New(matriculaId As Integer, turmaId As Integer, todos As Boolean, incluirAlunoSemRegisto As Boolean, report As DTOReport)
            IdMatricula = matriculaId
            IdTurma = turmaId
            TodosAlunos = todos
            IncluirAlunosSemRegisto = incluirAlunoSemRegisto
            Me.DTOReport = report
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Passed to PublishWithFileName; it starts True and is overwritten by Print(send) and by
    ''' CleanPrintComunicacoes.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the last PublishReport call; CleanPrintComunicacoes sets it back
    ''' to Nothing before a communications run.
    ''' </summary>
    Private _pdf As Byte()
    Private _app As InovarMais.Core.Shared.AppItem
    Private _anoLetivoInteiro As Integer
    Private _anoLetivoTexto As String
    Private _escolaUsaSemestres As Boolean
    Private _EB229Helper As InovarServices.EnsinoBasico.Impressao.EB229

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Chains to New() first for the button text, tooltip and click action, then sets the fields
    ''' that GeraReport depends on. Report generation therefore relies on this overload having run.
    ''' </summary>
    Public Sub New(isProfissional As Boolean)
        Me.New()
        _app = If(isProfissional, InovarMais.Core.Shared.AppItem.Profissional, InovarMais.Core.Shared.AppItem.EnsinoBasico)

        Dim sHelper = SessionHelper.GetFromSession()

        ' When _app equals 1, the year comes from the professional school-year object; otherwise
        ' it comes from the basic-education one. GeraReport uses the same test to choose its
        ' services.
        If _app = 1 Then
            _anoLetivoInteiro = sHelper.AnoLectivoProfissional.AnoLectivoInteiro
            _anoLetivoTexto = sHelper.AnoLectivoProfissional.AnoLectivoTexto
        Else
            _anoLetivoInteiro = sHelper.AnoLectivo.Inteiro
            _anoLetivoTexto = sHelper.AnoLectivo.Texto
        End If

        ' Computed once per instance from the integer year; it decides whether GeraReport looks up
        ' an organisation id or keeps 0.
        _escolaUsaSemestres = Vars.SingularCases.EscolaUsaSemestres(_anoLetivoInteiro)
        _EB229Helper = New InovarServices.EnsinoBasico.Impressao.EB229(_app)
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB229")
        ButtonToolTip = "Avaliações ao longo do ano"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    ''' <summary>
    ''' Maps every ReportDataNeeded value to False, so no preloaded data is requested; the report
    ''' reads the session and services itself.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim tableTypes As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                tableTypes(value) = False
            Next
            Return tableTypes
        End Get
    End Property

    ''' <summary>
    ''' Filled by SetPreConfigs and read only by PrintComunicacoes, which copies it into the
    ''' DTOReport; it stays Nothing if SetPreConfigs was never called.
    ''' </summary>
    Dim options As PrePrintDTO

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

#Region "IAmReportComunicacoes"

    ''' <summary>
    ''' Clears earlier pages and the previous PDF so that a communications run publishes only the
    ''' pages it adds itself.
    ''' </summary>
    Private Sub CleanPrintComunicacoes(send As Boolean)
        ClearPages()
        _pdf = Nothing
        _send = send
    End Sub
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        CleanPrintComunicacoes(send)
        dtoR.PrePrintConfis = options

        ' Passing Nothing to a Boolean parameter gives False, so only the enrolment equal to
        ' idMatricula is kept. With IncluirAlunosSemRegisto False, that student adds no page when
        ' no records exist.
        Dim data = New MyData(idMatricula, idTurma, Nothing, False, dtoR)
        Imprime(data)
        PublishReport()
    End Sub

    ''' <summary>
    ''' Por causa dos Processos ocorridos ao longo do ano letivo é preciso passar a escola.
    ''' </summary>
    Public Sub PrintComunicacoesProfissional(idMatricula As Integer, idTurma As Integer, numPautaTurmaProcesso As Boolean, todosAlunos As Boolean, incluirAlunosSemRegisto As Boolean, configOrdemNAturalModulos As Boolean, idEscola As Integer)
        CleanPrintComunicacoes(False)
        ' Takes the configuration values from the caller rather than from a DTOReport, unlike
        ' Imprime.
        GeraReport(idMatricula, idTurma, numPautaTurmaProcesso, todosAlunos, incluirAlunosSemRegisto, configOrdemNAturalModulos, idEscola)
        PublishReport()
    End Sub

#End Region

#Region "Print"

    Private Sub Print()
        Dim frm As New JOpcoesEB229
        With frm
            .Opcoes = AddressOf PrintAll
            .ShowDialog()
        End With
    End Sub

    Private Sub PrintAll(conf As PrePrintDTO)
        Dim sessHelper = SessionHelper.GetFromSession
        Dim idAluno = sessHelper.Report.FK_Aluno
        ' A single-student run needs a student chosen in the session report; FK_Aluno = 0 means
        ' none was chosen, so a warning is shown and nothing is generated.
        If Not conf.TodosAlunos AndAlso idAluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        Dim rtp = New DTOReport(ApplicationHelper.GetFromApplication, sessHelper)
        rtp.PrePrintConfis = conf
        Dim data = New MyData(sessHelper.Report.FK_Matricula, sessHelper.Report.IDTurma_EB208, conf.TodosAlunos, conf.IncluirAlunosSemRegisto, rtp)
        ' Imprime is the work delegate and PublishReport is the second delegate, so the merged PDF
        ' is published after the pages have been added.
        Dim asyncTask = New ASyncTask(300)
        asyncTask.Run(
            Sub() Imprime(data),
            Sub()
                PublishReport()
            End Sub
        )
    End Sub

    Private Sub Imprime(data As MyData)
        Me.Cursor = Cursors.WaitCursor

        Dim idMatricula = data.IdMatricula
        Dim idTurma = data.IdTurma
        ' Reads the numbering, module-order and school settings from the DTOReport's application
        ' data, then hands them to GeraReport as plain values.
        Dim numPautaTurmaProcesso As Boolean = data.DTOReport.MyApp.Config.NumPautaTurmaProcesso
        Dim configOrdemNAturalModulos As Boolean = data.DTOReport.MyApp.Config_profissional.ConfigOrdemNAturalModulos
        Dim idEscola As Integer = data.DTOReport.MyApp.Escola.ID
        GeraReport(idMatricula, idTurma, numPautaTurmaProcesso, data.TodosAlunos, data.IncluirAlunosSemRegisto, configOrdemNAturalModulos, idEscola)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GeraReport(idMatricula As Integer, idTurma As Integer, numPautaTurmaProcesso As Boolean, todosAlunos As Boolean,
                           incluirAlunosSemRegisto As Boolean, configOrdemNAturalModulos As Boolean, idEscola As Integer)

        ' Stays 0 unless the school uses semesters, in which case it is fetched for the class and
        ' later passed to each GetDados call.
        Dim idOrganizacao As Integer = 0

        If _escolaUsaSemestres Then
            idOrganizacao = New MomentosDeAvaliacaoHelper(idTurma, _app).GetIdOrganizacao()
        End If

        Dim nomeTurma As String = ""
        Dim listaDisciplinas = New List(Of DisciplinasTurma)
        Dim construtorRelatorio As Construtor
        Dim listaAlunos As List(Of AlunosTurma)
        Dim dominios As Dictionary(Of Integer, String)

        If (_app = 1) Then
            nomeTurma = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(idTurma)
            Dim listaDisciplinasTurmaProfissional = New InovarProfissionalDAL.DAL.TurmaService().DaListaDisciplinasTurma(idTurma)

            ' For each discipline, every module row becomes its own entry, with type and option
            ' group set to 0. For example, a discipline with 3 module rows adds 3 entries that
            ' share its name.
            For Each disciplinaTurmaP As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma In listaDisciplinasTurmaProfissional

                Dim dt = InovarServices.GLOBAL_.Profissional.ProfissionalModulosService.DaModulosDaDisciplinaDaTurmaByComponente(idTurma, disciplinaTurmaP.Pk_Disciplina, configOrdemNAturalModulos, idEscola, disciplinaTurmaP.ID_ComponenteFormacao)
                For Each dr As DataRow In dt.Rows
                    listaDisciplinas.Add(New DisciplinasTurma(disciplinaTurmaP.NomeExtenso, disciplinaTurmaP.Pk_Disciplina, 0, 0, InovarMais.Core.Extensions.Data.DataRows.Try(dr, "PK_Modulo", 0)))
                Next
            Next
        Else
            nomeTurma = New TurmaService().DaNomeTurmaComAno(idTurma, " ", "")

            Dim listaDisciplinasTurma As List(Of InovarServices.DALDTOs.DTODisciplinasTurma) = New TurmaService().DaListaDisciplinasTurma(idTurma)

            Dim idNivelEnsino As Integer = New CurriculosService().DaIDNivelEnsinoPelaTurma(idTurma)

            ' Modules of the vocational matrix are listed only when the level check reports
            ' vocational and criteria are configured for this class and organisation; otherwise
            ' the else branch lists whole disciplines.
            If New TurmaServiceNovoLayout().VerificaNivel(idNivelEnsino).Try(NivelEnsino.Ensino_Vocacional, False) AndAlso
               InovarServices.CriteriosV2.Service.TemCriteriosConfigurados(idTurma, idOrganizacao, _app) Then

                Dim sercviceVocacional As New InovarServices.EnsinoBasico.Vocacional.CursoService

                For Each disciplinaTurma As InovarServices.DALDTOs.DTODisciplinasTurma In listaDisciplinasTurma
                    Dim listaDeModulos = sercviceVocacional.ListarModulosDaMatrizDoMesmoAno(disciplinaTurma.PK_Disciplina, idTurma, disciplinaTurma.FK_GrupoOpcaoDisciplinar)

                    For Each modulo In listaDeModulos
                        listaDisciplinas.Add(New DisciplinasTurma(disciplinaTurma.Disciplina, disciplinaTurma.PK_Disciplina, disciplinaTurma.IDTipo, disciplinaTurma.FK_GrupoOpcaoDisciplinar, modulo.Pk_MatrizModuloVocacional))
                    Next
                Next

            Else
                ' One entry per discipline with module id 0, replacing the empty list created
                ' above.
                listaDisciplinas = New TurmaService().DaListaDisciplinasTurma(idTurma).Select(Function(x) New DisciplinasTurma(x.Disciplina, x.PK_Disciplina, x.IDTipo, x.FK_GrupoOpcaoDisciplinar, 0)).ToList
            End If
        End If

        ' A single Construtor is shared by every student's report. NumeroAluno selects pauta
        ' numbering when numPautaTurmaProcesso is True, and class numbering otherwise.
        construtorRelatorio = New Construtor With {
            .AnoLetivo = _anoLetivoTexto,
            .IDRelatorio = NomeReduzidoRelatorio,
            .NumeroAluno = If(numPautaTurmaProcesso, Relatorios.Alunos.Enums.NumeroAluno.Pauta, Relatorios.Alunos.Enums.NumeroAluno.Turma),
            .Turma = nomeTurma
        }

        listaAlunos = _EB229Helper.GetAlunosTurma(idTurma)

        ' Keeps only the enrolment equal to idMatricula. If none matches, the loop below adds no
        ' page.
        If Not todosAlunos Then
            listaAlunos = listaAlunos.Where(Function(x) x.IdMatricula = idMatricula).ToList()
        End If

        ' Domains are loaded once per class and reused for every student.
        dominios = InovarServices.InstrumentosDeAvaliacao.GetDominiosDaTurma(idTurma, _anoLetivoInteiro, _app)

        For Each al As AlunosTurma In listaAlunos
            Dim idAluno As Integer = 0
            Dim numeroOrdemTurma As Integer = 0
            If _app = 1 Then
                ' In this branch each student is skipped when TemProfissional(False) is False, so
                ' the run can end with no pages.
                If Not InovarServices.SubSistema.TemProfissional(False) Then Continue For
                Dim matricula = New InovarProfissionalDAL.DAL.Matricula(al.IdMatricula)
                idAluno = matricula.Fk_Aluno
                numeroOrdemTurma = matricula.NumeroOrdemTurma
            Else
                Dim matricula = New InovarDal.DALENSINOBASICO.Matricula(al.IdMatricula)
                idAluno = matricula.Fk_Aluno
                numeroOrdemTurma = matricula.NumeroOrdemTurma
            End If

            ' Supplies the name and process number used for the student's data rows and for the
            ' placeholder row.
            Dim dtoAluno = New InovarServices.GLOBAL_.AlunoService().GetIdentificacaoSimples(idAluno)

            GeraReportAluno(al.IdMatricula, idTurma, numPautaTurmaProcesso, construtorRelatorio, idOrganizacao, dominios, listaDisciplinas, incluirAlunosSemRegisto, idAluno, dtoAluno.Nome, dtoAluno.Processo, numeroOrdemTurma)
        Next
    End Sub

    Private Sub GeraReportAluno(idMatricula As Integer, idTurma As Integer, numPautaTurmaProcesso As Boolean, construtorRelatorio As Construtor, idOrganizacaoV2 As Integer,
                                dominios As Dictionary(Of Integer, String), listaDisciplinas As List(Of DisciplinasTurma), incluirAlunosSemRegisto As Boolean,
                                idAluno As Integer, nomeAluno As String, processoAluno As Integer, numeroOrdemTurma As Integer)

        Dim relt = New Relatorios.Alunos.EB229(construtorRelatorio)

        Dim listaDados = New List(Of Dados)

        ' Sorted by discipline name. OrderBy is stable, so the module entries of one discipline
        ' keep the order in which they were added; disciplines A(m1, m2) and B(m3) are processed
        ' as A-m1, A-m2, B-m3.
        For Each disciplinaTurma In listaDisciplinas.OrderBy(Function(x) x.Disciplina)
            Dim lista = _EB229Helper.GetDados(idMatricula, idTurma, disciplinaTurma.IdDisciplina, numPautaTurmaProcesso, idOrganizacaoV2, _anoLetivoInteiro, disciplinaTurma.IdModulo, disciplinaTurma.IdGrupoOpcaoDisciplinar, disciplinaTurma.IdTipoDisciplina, dominios, idAluno, nomeAluno, processoAluno, numeroOrdemTurma)

            ' A Nothing or empty result for a discipline contributes no rows.
            If lista IsNot Nothing AndAlso lista.Any Then
                listaDados.AddRange(lista)
            End If
        Next

        ' With no rows at all, the student is dropped unless incluirAlunosSemRegisto is set. In
        ' that case a single row carrying only the name and class number keeps the student in the
        ' document.
        If Not listaDados.Any Then
            If Not incluirAlunosSemRegisto Then
                Exit Sub
            Else
                Dim d = New Dados(nomeAluno, numeroOrdemTurma.ToString, Nothing, Nothing, Nothing)
                listaDados.Add(d)
            End If
        End If

        relt.SetToReport(listaDados)

        ' Each student adds one page set; pages accumulate until PublishReport merges them.
        AddPage(relt, DownloadContentType.PDF)

    End Sub

    Private Sub PublishReport()
        ' Merges every page added since the last clear into one PDF named after
        ' NomeReduzidoRelatorio; _send is passed through unchanged.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, "", NomeReduzidoRelatorio)
    End Sub

#End Region

End Class
