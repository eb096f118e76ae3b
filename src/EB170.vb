' Two report buttons live here. EB170 prints one qualifications certificate page per selected
' enrolment. Its Print() checks the selection, records who is printing for the RGPD log, and opens
' the PrePrint dialog. The chosen options then run two background steps in turn. The first step
' loads module data and flags students who have not finished every module. The second asks for
' confirmation when any student is flagged, then builds the pages, publishes the PDF and logs
' access to sensitive data. These steps share state through the _config, _dados, _idsAlunos and
' _alunosSemModulosConcluidos fields. EB171 builds a single report from the session's Blocos in
' one synchronous pass.
Imports InovarProfissionalDAL
Imports i9.Services.AtividadesExtra
Imports i9.Services
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.MatriculaService
Imports InovarServices.EnsinoBasico.Impressao.EB170
Imports Relatorios.Alunos.EB170
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices.Extensions

Public Class EB170
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

#Region " IHaveDadosSensiveis "

    ''' <summary>
    ''' Passed to PublishWithFileName in SendReport. It stays True unless the interface overload
    ''' Print(send) overwrites it.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Filled only by SendReport, so it stays Nothing until a print run has been published.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The values captured in Print() before the dialog opens are read later by SaveRGPDLog.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Recreated on every Print() and filled by Generate, so the log covers only students printed
    ''' in that run.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

#End Region

#Region "Ctor"
    Private _config As DTOReport

    ''' <summary>
    ''' One Helper per session enrolment. CheckModulosConcluidos replaces it, and Generate reads it.
    ''' </summary>
    Private _dados As New List(Of Helper)
    ''' <summary>
    ''' True when at least one Helper has SemTodosModulosConcluidos. It is reset at the start of
    ''' every check.
    ''' </summary>
    Private _alunosSemModulosConcluidos As Boolean = False

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB170")
        ButtonToolTip = "Certificado de Habilitações"

        ' A button click goes to the parameterless Print, which validates the selection and opens
        ' the dialog.
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Sprint 51 -> 768 - Cópia de 170 em EB"

#End Region

#Region "Métodos Públicos"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Used as the report id, the published file name and part of the RGPD view label.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Basico_Vocacional}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value starts as False, so only Aluno and Alunos are
            ' requested.
            For Each x As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                result(x) = False
            Next

            result(ReportDataNeeded.Aluno) = True
            result(ReportDataNeeded.Alunos) = True

            Return result
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Starts a print run. Nothing past the validation runs unless a student or an enrolment is
    ''' selected.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim session As SessionHelper = SessionHelper.GetFromSession
        ' With FK_Aluno 0 and enrolment values {0, 0}, no value is above 0, so the warning shows
        ' and the run stops.
        If session.Report.FK_Aluno = 0 Then
            If session.Report.Matriculas.Where(Function(x) x.Value > 0).Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = Me.GetCallerIP()
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _idsAlunos = New List(Of Integer)
        ' When the user confirms the dialog, Print(conf) is called with the chosen format.
        PrePrint.Open(AddressOf Print, {PrePrint.Opcao.PDF_DOC})
    End Sub

    ''' <summary>
    ''' Stores the chosen options and starts the first background step.
    ''' </summary>
    Private Sub Print(conf As PrePrintDTO)
        Dim config As New DTOReport With {.PrePrintConfis = conf}

        Dim task As New ASyncTask(300, "", Nothing)
        ' _config must be set before task.Run because CheckModulosConcluidos reads the session
        ' through it.
        _config = config
        ' CheckModulosConcluidos runs first, and IniciarReport runs after it.
        task.Run(AddressOf CheckModulosConcluidos, AddressOf IniciarReport)
    End Sub

    ''' <summary>
    ''' Loads module data for every enrolment and records whether each student finished all modules.
    ''' </summary>
    Private Sub CheckModulosConcluidos()
        Dim service As New InovarServices.EnsinoBasico.MatriculaService
        Dim result As New List(Of Helper)
        _alunosSemModulosConcluidos = False

        Dim idCurso As Integer
        ' When no course has been picked, the course of the first enrolment's key is used for
        ' every student.
        If _config.MySession.Report.IDCursoSelecionadoHabilitacoesDoVocacional = 0 Then
            idCurso = service.GetAlunoCurso(_config.MySession.Report.Matriculas.FirstOrDefault.Key).fkCurso
        Else
            idCurso = _config.MySession.Report.IDCursoSelecionadoHabilitacoesDoVocacional
        End If

        For Each pk In _config.MySession.Report.Matriculas
            Dim serv As New Impressao.EB170
            ' Each enrolment gets its own Impressao.EB170 instance, which is kept in the Helper
            ' for the later page build.
            serv.Load(pk.Value, idCurso)
            Dim total As Integer = serv.SourceModulosConcluidos.Sum(Function(x) x.TotalModulos)
            Dim concluidos As Integer = serv.SourceModulosConcluidos.Sum(Function(x) x.TotalModulosConcluidos)

            ' If a student's totals give 12 modules against 10 concluded, 12 <> 10, so this
            ' student is flagged.
            Dim semTodosModConcl As Boolean = total <> concluidos
            Dim helper As New Helper With {.PkAluno = pk.Value, .PkCurso = idCurso, .ServiceImpressao = serv, .SemTodosModulosConcluidos = semTodosModConcl}
            result.Add(helper)

            If semTodosModConcl Then
                _alunosSemModulosConcluidos = True
            End If
        Next

        ' The list is assigned only after the loop, so _dados never holds a partial result.
        _dados = result
    End Sub

    ''' <summary>
    ''' Second background step. It decides whether to ask the user before generating.
    ''' </summary>
    Private Sub IniciarReport()
        If _alunosSemModulosConcluidos Then
            Dim s As String = ""
            ' The wording depends on the number of enrolments loaded, not on how many students are
            ' flagged.
            If _dados.Count > 1 Then
                s = "Existem alunos que não concluíram todos os módulos."
            Else
                s = "O(A) aluno(a) não tem todos os módulos concluidos."
            End If

            s = s & Environment.NewLine & Environment.NewLine & " - Pretende imprimir?"
            ' Generation continues only through this callback. If the user answers no, nothing is
            ' printed or logged.
            MyMsg.YN(s, AddressOf GenerateAsync)

        Else
            GenerateAsync()
        End If
    End Sub

    Private Sub GenerateAsync()
        Dim task As New ASyncTask(300, "", Nothing)
        ' Builds every page first and then publishes, so SendReport sees the full _idsAlunos list.
        task.Run(
            Sub() Generate(_dados),
            Sub() SendReport(_config)
        )
    End Sub

    ''' <summary>
    ''' Picks each student's latest enrolment and adds one page for it.
    ''' </summary>
    Private Sub Generate(data As List(Of Helper))
        Dim service As New InovarServices.EnsinoBasico.Vocacional.MatriculaService
        Dim nivel As New InovarServices.GLOBAL_.MISI.NivelEnsino
        Dim auxAnos As New Dictionary(Of Integer, Boolean)

        For Each item In data
            Dim allAnos As List(Of InovarServices.EnsinoBasico.Vocacional.MatriculaService.MatriculaAluno) = service.ListarMatriculasDoAluno(item.PkAluno, item.PkCurso)
            ' Takes the highest fkAno and breaks ties by the latest UltimaDataMatricula. For years
            ' 1 and 2 this picks year 2.
            Dim anoMat As InovarServices.EnsinoBasico.Vocacional.MatriculaService.MatriculaAluno = allAnos.OrderByDescending(Function(x) x.fkAno).ThenByDescending(Function(x) x.UltimaDataMatricula).FirstOrDefault

            ' A student with no enrolment in the course gets no page and is not logged.
            If Not IsNothing(anoMat) Then

                ' auxAnos caches GetSeUltimoAnoDoCiclo per year, so students in the same year
                ' trigger one lookup.
                If Not auxAnos.ContainsKey(anoMat.fkAno) Then
                    auxAnos(anoMat.fkAno) = nivel.GetSeUltimoAnoDoCiclo(anoMat.fkAno)
                End If

                Dim isUltimoAno As Boolean = auxAnos(anoMat.fkAno)

                GenerateReportAluno(_config, item.PkAluno, anoMat.fkMatricula, item.ServiceImpressao, item.SemTodosModulosConcluidos, isUltimoAno)

                _idsAlunos.Add(item.PkAluno)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Gathers the student's identity, course, completion status, level and final grade, then adds
    ''' one certificate page.
    ''' </summary>
    Private Sub GenerateReportAluno(data As DTOReport, pkAluno As Integer, pkMatricula As Integer,
                                    helper As Impressao.EB170,
                                    semTodosModsConcluidos As Boolean, isUltimoAno As Boolean)

        Dim servAluno As New InovarServices.EnsinoBasico.AlunoService
        Dim servGlobalAluno As New InovarServices.GLOBAL_.AlunoService
        Dim servUtil As New InovarServices.GLOBAL_.UtilService
        Dim servMat As New InovarServices.EnsinoBasico.MatriculaService
        Dim servCurrics As New CurriculosService
        Dim servTurma As New TurmaServiceNovoLayout

        Dim pkTurma As Integer = servMat.Get_PKTurma(pkMatricula)

        Dim moradaNat As InovarServices.DALDTOs.DTOMoradaNaturalidadeAluno = servAluno.Get_DadosMoradaNaturalidade(pkAluno)
        Dim curso As InovarServices.DALDTOs.DTOCursoTurma = servCurrics.DaCursoDaTurma(pkTurma)
        Dim aluno As InovarDal.DALIDENT.IdentAluno = servGlobalAluno.DaDadosAlunoPeloPK(pkAluno)
        Dim concluiu As Boolean = False

        ' In a cycle's final year, completion comes from the cycle check. Otherwise it is True
        ' only when the helper has a final completion year.
        If isUltimoAno Then
            concluiu = servMat.VerificarSeAlunoTerminouCiclo(pkAluno, curso.FK_NivelEnsino)
        Else
            If helper.TemAnoFinalConclusao Then
                concluiu = True
            End If
        End If

        Dim servNivel As Dictionary(Of NivelEnsino, Boolean) = servTurma.VerificaNivel(curso.FK_NivelEnsino)
        Dim notaProj As InovarServices.EnsinoBasico.MatriculaService.DTONotaProjectoPAF = servMat.ListarNotaEProjectoPAF(pkMatricula)
        Dim nivelVoc As String = ""
        ' The 11-or-more level wins over the 9-or-more level. Any other level leaves the value
        ' empty.
        If servNivel(NivelEnsino.Vocacional_11_AnosOuMais) Then
            nivelVoc = "1"
        ElseIf servNivel(NivelEnsino.Vocacional_9_AnosOuMais) Then
            nivelVoc = "2"
        End If

        ' For Secundario_Vocacional, the course-level grade replaces the enrolment grade read
        ' above.
        If servNivel(NivelEnsino.Secundario_Vocacional) Then
            notaProj = servMat.ListarNotaEProjectoPAFVoc(pkAluno, curso.PK_Curso)
        End If

        Dim frequencia As String = helper.GetDescricaoFrequencia(pkTurma, pkMatricula, concluiu, data.MySession.AnoLectivo.Inteiro)


        Dim rel As Relatorios.Alunos.EB170
        Dim construtor As New Relatorios.Alunos.EB170.Construtor With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .BI = servUtil.DaTipoIdentificacao(aluno.Id_TipoDocIdent, True) & " com o número " & aluno.OutroDocIdent,
            .CargoServicosAdministrativos = data.MyApp.Escola.TipoOrgaoGestao,
            .ChefeSAE = data.MyApp.Escola.NomeOrgaoGestao,
            .ConcelhoEscola = data.MyApp.Escola.Concelho,
            .ConcelhoNaturalidade = moradaNat.Naturalidade.Concelho,
            .Concluiu = concluiu,
            .DataNascimento = aluno.Nascimento.To_ddmmyyyy_ZeroPadded(),
            .Freguesia = moradaNat.Naturalidade.Freguesia,
            .Frequencia = frequencia,
            .Nivel = nivelVoc,
            .NomeAluno = aluno.Nome.Trim,
            .NomeCurso = curso.Nome,
            .NomeMae = aluno.Mae.Trim,
            .NomePai = aluno.Pai.Trim,
            .NumProcAluno = CStr(aluno.NumeroProcesso),
            .PAF = "{0} ({1}) Valores".FormatWith(notaProj.Nota, servUtil.PorExtenso(notaProj.Nota))
        }

        rel = New Relatorios.Alunos.EB170(construtor, New Relatorios.Alunos.EB170.Configuracao With {.MostraCabecalho = True, .MostraRodape = True})
        ' For a flagged student, each subject shows NumModulosTotalDe instead of NumModulos.
        Dim source = helper.SourceModulosConcluidos.Select(Function(m) New Relatorios.Alunos.EB170.Formula With {.Disciplina = m.Disciplina, .NumModulos = If(semTodosModsConcluidos, m.NumModulosTotalDe, m.NumModulos)})
        rel.AddSource(source)

        rel.AddSourceToModulosPraticos(helper.SourceModulosPraticos.Select(Function(m) New Relatorios.Alunos.ModulosPraticos.Formula With {.Disciplina = m.Disciplina, .Modulo = m.Modulo, .Nota = m.Nota, .Data = m.Data.To_ddmmyyyy_ZeroPadded("")}))
        ' Adds one page to the output that the base class later publishes in SendReport.
        AddPage(rel, data.PrePrintConfis.Formato, False)
    End Sub

    Private Sub SendReport(conf As DTOReport)
        ' Runs after every page has been added. Logging happens only once publishing returns.
        _pdf = PublishWithFileName(_send, conf.PrePrintConfis, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunos)
    End Sub

    ''' <summary>
    ''' Records that date of birth and identity document, both printed on the certificate, were
    ''' shown for these students.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' An empty run writes no log entry.
        If Not idsAlunos.HasItems Then Exit Sub

        Dim camposSensiveis As List(Of String) = {
          "Data de nascimento",
          "Doc. Ident"
        }.ToList

        ' Distinct removes duplicate ids when a student appears more than once.
        Dim ents = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList)

        Dim log = RGPD_Helper.BuildLog(_ip, _vista, ents, camposSensiveis, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)
    End Sub

    ''' <summary>
    ''' Carries one enrolment's check result from CheckModulosConcluidos to Generate.
    ''' </summary>
    Private Class Helper
        Public Property PkAluno As Integer
        Public Property PkCurso As Integer
        Public Property ServiceImpressao As Impressao.EB170
        Public Property SemTodosModulosConcluidos As Boolean
    End Class
End Class

''' <summary>
''' Prints the session's Blocos as meetings in one PDF, with no dialog or background step.
''' </summary>
Public Class EB171
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB171")
        ButtonToolTip = "Blocos"

        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Métodos Públicos"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array means no teaching level is declared for this button.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is set to False, so no student data is requested.
            For Each x In System.Enum.GetValues(GetType(ReportDataNeeded))
                result(CType(x, ReportDataNeeded)) = False
            Next
            Return result
        End Get
    End Property

#End Region

    Private Sub Print()
        ' Stops with a warning when there are no blocks to print.
        If SessionHelper.GetFromSession.Report.Blocos.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        Generate()
    End Sub

    Private Sub Generate()
        Dim report As New Relatorios.Alunos.EB171.Relatorio(NomeReduzidoRelatorio)
        For Each formula In SessionHelper.GetFromSession.Report.Blocos
            ' Item1 gives the block's name, day and time. Item2 is passed as the last argument for
            ' that meeting.
            report.AddReuniao(formula.Item1.NomeBloco, formula.Item1.Dia, formula.Item1.Hora, formula.Item2)
        Next

        ' Finalises the report before publishing. Output is always PDF, whatever the caller's
        ' format.
        report.SetToReport()
        _pdf = PublishWithFileName(report, _send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
    End Sub
End Class
