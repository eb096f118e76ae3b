' Prints the secondary-level descriptive synthesis as one page per student, through two report
' buttons that share the same flow. Print reads school and school-year data into fields. It then
' either prints straight away for the email path, or opens the PrePrint dialog, whose callback
' forces period 3 before calling Imprime. Imprime copies the chosen options and the session's
' class, enrolment and student ids into fields, then starts an ASyncTask that runs PrintReport and
' then AbreDoc. PrintReport calls ImprimeMapa once per student, and AbreDoc publishes the pages
' into the PDF property. All of this state lives in instance fields, so Imprime must fill them
' before the task reads them.
Imports InovarDal.DALENSINOBASICO
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoSecundario
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_
Imports System.Linq
Imports System.Windows.Forms
Imports i9.Services
Imports InovarDal.IdentOrmModel
Imports InovarServices.Semestres
Imports Relatorios.Alunos
Imports System.Data
Imports InovarServices.Semestres.Relatorios
Imports InovarServices.SEGE.V1
Imports InovarMais.Reporting.Common
Imports InovarMais.Core.Shared

''' <summary>
''' Síntese descritiva do secundário.
''' </summary>
Public Class S16
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Sent to Publish in AbreDoc. It starts True, and Print(send) overwrites it before each run.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only by AbreDoc when the async task ends. It stays Nothing if Imprime returns early.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' These three ids are copied from sessao.Report in Imprime. PrintReport uses them as the
    ''' single-student fallback and as the class for every page.
    ''' </summary>
    Private _FK_Turma As Integer
    Private _FK_Matricula As Integer
    Private _FK_Aluno As Integer

    ''' <summary>
    ''' Returns the bytes from the latest completed Publish. It is Nothing before the first run
    ''' finishes.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The label is built by PrintHelper from the type name and the fixed report code.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S16")
        Me.ButtonToolTip = "Síntese descritiva do secundário (do último período, sem exames)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The tooltip doubles as the long report name.
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Passes the already-built ButtonText through the same helper again. The result is
            ' used as IDRelatorio on each page.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets a caller choose whether Publish sends the document. It stores the flag, then runs the
    ''' normal flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The button applies only to the secondary level.
            Return {NivelEnsino.Secundário}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Builds a new dictionary on each read. Every ReportDataNeeded value is set to False,
            ' then only Turma and Aluno are set to True.
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(CType(item, ReportDataNeeded)) = False
            Next

            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Aluno) = True

            Return dic
        End Get
    End Property

    Private Sub Print()
        ' Reset to True on every run; only the email branch below turns it off. It decides whether
        ' Imprime shows the missing-student warning and whether AbreDoc calls HideWarningMessage.
        _showWarning = True
        Dim sessao = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()

        ' These values come from the application and session objects. _anoLectivo later decides
        ' the semester branch in ImprimeMapa, and _anoLectivoTexto is printed on each page.
        _totalAulasFaltasPorPeriodo = app.Config.TotalAulasFaltasPorPeriodo
        _logotiposRelatoriosDataTable = app.Logo
        _nomeEscolaImpressao = app.Escola.NomeImpressao
        _anoLectivoTexto = sessao.AnoLectivo.Texto
        _anoLectivo = sessao.AnoLectivo.Inteiro
        _moradaEscola = app.Escola.Morada
        _codigoPostalEscola = app.Escola.CodigoPostal
        _telefoneEscola = app.Escola.Telefone
        _faxEscola = app.Escola.Fax
        _emailEscola = app.Escola.Email


        ' In the email-communications path there is no dialog. The period is the session's current
        ' period, not the forced 3, and the output is a single-student PDF. With warnings off, a
        ' missing student ends the run silently.
        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False

            Dim dto2 = New PrePrintDTO With {
            .Periodo = SessionHelper.GetFromSession.AnoLectivo.Periodo,
            .TodosAlunos = False,
            .Extensao = ".pdf",
            .Formato = DownloadContentType.pdf
            }

            Imprime(dto2)

            Return
        End If

        ' A class counts as chosen only when a single class id is present.
        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' This text is shown in the dialog as the InfoMsg option.
        Dim message = $"Este documento destina-se ao último {Resources.Lang.Periodo.ToLower} do ano.{Environment.NewLine} Para os {Resources.Lang.Periodos.ToLower} anteriores use o EB56."


        ' The dialog offers all students, PDF/DOC, domains with grades, global evaluations, alinea
        ' and blank-page separation. On confirm it calls ImprimeApenas3Periodo with the filled
        ' PrePrintDTO.
        PrePrint.Open(AddressOf ImprimeApenas3Periodo, {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.InfoMsg, New Object() {message}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DominiosNotas, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComAvaliacoesGlobais, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Alinea, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {})})
    End Sub

    Private Sub ImprimeApenas3Periodo(options As PrePrintDTO)
        ' Overrides whatever period the DTO carries. For example, with a session period of 2, the
        ' interactive path still prints period 3, unless ImprimeMapa later swaps in the last
        ' evaluation moment.
        options.Periodo = 3
        Imprime(options)
    End Sub

    ''' <summary>
    ''' This block of fields is filled by Print from the application and session objects before any
    ''' dialog opens.
    ''' </summary>
    Private _totalAulasFaltasPorPeriodo As Boolean
    Private _logotiposRelatoriosDataTable As DataTable
    Private _nomeEscolaImpressao As String
    Private _anoLectivoTexto As String
    Private _anoLectivo As Integer
    Private _moradaEscola As String
    Private _codigoPostalEscola As String
    Private _telefoneEscola As String
    Private _faxEscola As String
    Private _emailEscola As String
    Private _utilizaSumarios As Boolean


    ''' <summary>
    ''' The dialog options are copied by Imprime and read by ImprimeMapa on the background task.
    ''' </summary>
    Private _mostraDominios As Boolean
    Private _DominiosComNotas As Boolean
    Private _ComAvaliacoesGlobais As Boolean
    Private _periodo As Integer
    Private _todosAlunos As Boolean
    Private _tipo As DownloadContentType
    Private _extensao As String
    Private _comAlinea As Boolean
    Private _folhaEmBrancoSeparar As Boolean
    Private _showWarning As Boolean

    ''' <summary>
    ''' Copies the options and session ids into fields before the task starts. The student check
    ''' below uses the single-student ids even when the all-students option is set.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO)
        Dim sessao = SessionHelper.GetFromSession

        _DominiosComNotas = options.MostraNotaDoDominio
        _mostraDominios = options.MostraDominio
        _periodo = options.Periodo
        _todosAlunos = options.TodosAlunos
        _tipo = options.Formato
        _extensao = options.Extensao
        _ComAvaliacoesGlobais = options.ComAvaliacoesGlobais
        _comAlinea = options.Alineas
        _folhaEmBrancoSeparar = options.FolhaEmBrancoSeparar

        _FK_Aluno = sessao.Report.FK_Aluno
        _FK_Matricula = sessao.Report.FK_Matricula
        _FK_Turma = sessao.Report.FK_Turma

        ' Stops before any task runs when IsIn finds 0 among the selected student and enrolment
        ' ids. The warning appears only on the interactive path.
        If UiExtensions.IsIn(0, sessao.Report.FK_Aluno, sessao.Report.FK_Matricula) Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return
        End If

        ' Keys are enrolment ids and values are student ids, as PrintReport reads them with kp.Key
        ' and kp.Value.
        _matriculasAlunosSelecionados = sessao.Report.Matriculas

        ' Evaluated once per run for the selected class and reused for every page.
        _utilizaSumarios = sessao.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_FK_Turma)

        ' PrintReport runs with a fresh DTOReport, then AbreDoc runs. Both read the fields set
        ' above, so this must stay the last step of Imprime.
        Dim task = New ASyncTask(300, "", Nothing)
        task.Run(AddressOf PrintReport, New DTOReport, AddressOf AbreDoc)
    End Sub

    ''' <summary>
    ''' List of Matriculas selected
    ''' </summary>
    Private _matriculasAlunosSelecionados As System.Collections.Generic.Dictionary(Of Int32, Int32)

    ''' <summary>
    ''' Picks the students. With the all-students option, every student in the class is listed,
    ''' ordered by name. Otherwise any selected enrolments are used, and failing that the single
    ''' session student. For example, selection {501→12, 502→13} yields two pages, in dictionary
    ''' order.
    ''' </summary>
    Private Sub PrintReport(ByVal dto As DTOReport)
        If (_todosAlunos) Then
            Dim list As List(Of DTOAlunoDaTurmaEDisciplina) = New TurmaServiceNovoLayout().DaListaAlunosTurma(_FK_Turma, False)

            For Each dtoAlunoDaTurmaEDisciplina As DTOAlunoDaTurmaEDisciplina In list.OrderBy(Function(x) x.NomeAluno)
                ImprimeMapa(dtoAlunoDaTurmaEDisciplina.PK_Aluno, dtoAlunoDaTurmaEDisciplina.FK_Matricula,
                    _FK_Turma, _tipo, _periodo, dto)
            Next
        Else
            If _matriculasAlunosSelecionados IsNot Nothing AndAlso _matriculasAlunosSelecionados.Any Then
                For Each kp As KeyValuePair(Of Int32, Int32) In _matriculasAlunosSelecionados
                    ImprimeMapa(kp.Value, kp.Key, _FK_Turma, _tipo, _periodo, dto)
                Next
            Else
                ImprimeMapa(_FK_Aluno, _FK_Matricula, _FK_Turma, _tipo, _periodo, dto)
            End If
        End If
    End Sub

    Private Sub AbreDoc()
        ' On the email path, any warning message left over is hidden before publishing.
        If Not _showWarning Then HideWarningMessage()

        ' Publish turns the pages added by ImprimeMapa into one document of the chosen type and
        ' extension. It can separate them with blank pages.
        _pdf = Publish(_send, _tipo, _extensao, , _folhaEmBrancoSeparar)
    End Sub

    ''' <summary>
    ''' Builds and adds one page for a single enrolment. It picks a semester or period data source,
    ''' then looks up the transition result, the teaching team's texts and the student name.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, tipo As DownloadContentType,
                            periodo As Integer, dto As DTOReport)
        Dim nivelEnsino = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)

        Dim utilService = New InovarServices.EnsinoBasico.UtilService()
        Dim serviceTurma = New InovarServices.EnsinoBasico.TurmaService()


        ' These defaults are the normal period name and the "3.ºP" label. The semester branch
        ' replaces all three values below.
        Dim nomePeriodoSemestre As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, periodo)
        Dim lastMomento = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
        Dim momento As String = "3.ºP"

        Dim dt As New DataTable
        ' The semester branch runs only when the school uses semesters that year and the class has
        ' a last evaluation moment. In that case periodo becomes the moment Id, which then feeds
        ' the team and global-evaluation lookups.
        If Vars.SingularCases.EscolaUsaSemestres(_anoLectivo) AndAlso lastMomento IsNot Nothing Then
            dt = (New InovarServices.Semestres.Relatorios.S16).Imprimir(pkMatricula, pkTurma, _utilizaSumarios, True, _comAlinea, Nothing)
            periodo = lastMomento.Id
            nomePeriodoSemestre = SemestresReportsHelper.GetNomeMomento(lastMomento.Id)
            momento = lastMomento.DesignacaoCurta
        Else
            ' The period-based data source uses the periodo passed in: 3 from the dialog, or the
            ' session period on the email path.
            dt = New EnsinoSecundario.ImpressoesService().ImprimirMapa016(pkMatricula, periodo, pkTurma, _utilizaSumarios, True, _comAlinea)
        End If

        ' The transition stays empty when no AvaliacaoMatriculaTurma row matches this enrolment
        ' and class.
        Dim transita = ""
        Dim avaliacaoMatriculaTurma = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()

        If avaliacaoMatriculaTurma IsNot Nothing Then
            transita = New AvaliacaoMatricula(avaliacaoMatriculaTurma.Fk_AvaliacaoMatricula).Avaliacao
        End If

        ' This uses periodo after any semester replacement, so the team texts match the printed
        ' moment.
        Dim equipa = New ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)
        Dim nomeAluno As String = New InovarServices.EnsinoBasico.AlunoService().ListarNomeAluno(pkAluno)

        Dim Alineas = ""
        ' Only the first row's Alinea is read, and the fixed legend is always appended. An empty
        ' table prints just the legend; a first row with "x" gives "x SP - Situação Pendente;
        ' ...".
        If dt.Rows.Count > 0 Then
            Alineas = dt.Rows(0)("Alinea")
        End If
        Alineas &= " SP - Situação Pendente; NP - Não Progride; NA - Não Aprovado; A - Aprovado; P - Progride; AE - Admitido Exame"

        ' The header data comes from the lookups above. The display flags come from the dialog
        ' options, and the transition is always shown.
        Dim report As S016EX = New S016EX(New S016EX.Construtor() With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .CicloEnsino = nivelEnsino,
            .AnoLetivo = _anoLectivoTexto,
            .Periodo = nomePeriodoSemestre,
            .NomeAluno = nomeAluno,
            .Ano = serviceTurma.DaNomeAnoTurma(pkTurma),
            .Turma = serviceTurma.DaDesignacaoTurma(pkTurma),
            .Alineas = Alineas,
            .MedidasApoio = equipa.MedidasApoio,
            .Momento = momento,
            .ApreciacaoGlobal = equipa.ApreciacaoGlobal,
            .Transita = transita
        }, New S016EX.Configuracao() With {
            .MostraTransita = True,
            .MostraDominio = _mostraDominios,
            .MostraNotaDominio = _DominiosComNotas,
            .MostraAvaliacaoGlobal = _ComAvaliacoesGlobais
        })
        report.AddSource(dt)
        ' The global-evaluation source is added only when that dialog option was ticked.
        If _ComAvaliacoesGlobais Then _
            report.AddSourceToAvaliacaoGlobal(dto.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        ' The page is appended to the pending document before the report and table are disposed.
        AddPage(report, tipo, False)
        report.Dispose()

        dt.Dispose()
    End Sub

End Class


''' <summary>
''' Síntese descritiva do secundário (completo, com exames)
''' </summary>
Public Class S16Ex
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' Same shared fields and flow as S16. The differences are an annulments option in place of the
    ''' domain and alinea options, and global evaluations always shown.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _FK_Turma As Integer
    Private _FK_Matricula As Integer
    Private _FK_Aluno As Integer

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The label is built from the type name and this button's own code.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "S16Ex")
        Me.ButtonToolTip = "Síntese descritiva do último período (inclui exames)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The tooltip doubles as the long report name.
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The result is used as IDRelatorio on each page.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Stores the send flag for AbreDoc, then runs the normal flow.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundário}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts False; only Turma and Aluno are set to True.
            Dim dic = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(CType(item, ReportDataNeeded)) = False
            Next

            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Aluno) = True

            Return dic
        End Get
    End Property

    Private Sub Print()
        ' Unlike S16, _showWarning is not reset here; Imprime sets it from its parameter.
        Dim sessao = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()

        _totalAulasFaltasPorPeriodo = app.Config.TotalAulasFaltasPorPeriodo
        _logotiposRelatoriosDataTable = app.Logo
        _nomeEscolaImpressao = app.Escola.NomeImpressao
        _anoLectivoTexto = sessao.AnoLectivo.Texto
        _anoLectivo = sessao.AnoLectivo.Inteiro
        _moradaEscola = app.Escola.Morada
        _codigoPostalEscola = app.Escola.CodigoPostal
        _telefoneEscola = app.Escola.Telefone
        _faxEscola = app.Escola.Fax
        _emailEscola = app.Escola.Email

        If ReportingHelper.From_Comunicacoes_Email Then
            ' The email path shows the last-period notice as a warning message, then prints the
            ' session period to PDF with annulments off.
            MyMsg.W($"Este documento destina-se ao último {Resources.Lang.Periodo.ToLower} do ano.{Environment.NewLine} Para os {Resources.Lang.Periodos.ToLower} anteriores use o EB56.")

            Dim dto2 = New PrePrintDTO With {
            .Periodo = SessionHelper.GetFromSession.AnoLectivo.Periodo,
            .TodosAlunos = False,
            .Extensao = ".pdf",
            .Formato = DownloadContentType.pdf,
            .ComAnulacoes = False
            }

            ' Passing False both silences the missing-student warning and makes AbreDoc call
            ' HideWarningMessage.
            Imprime(dto2, False)

            Return
        End If

        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The dialog text refers to the 3rd period, matching the override in
        ' ImprimeApenas3Periodo.
        Dim message = $"Este documento destina-se ao 3º {Resources.Lang.Periodo.ToLower}.{Environment.NewLine} Para os {Resources.Lang.Periodos.ToLower} anteriores use o EB56."


        ' This dialog offers annulments instead of the domain, global-evaluation and alinea
        ' options.
        PrePrint.Open(AddressOf ImprimeApenas3Periodo, {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.InfoMsg, New Object() {message}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComAnulacoes, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {})})
    End Sub

    Private Sub ImprimeApenas3Periodo(options As PrePrintDTO)
        ' Forces period 3 for every interactive run. The interactive call keeps the default
        ' showWarning of True.
        options.Periodo = 3
        Imprime(options)
    End Sub

    Private _totalAulasFaltasPorPeriodo As Boolean
    Private _logotiposRelatoriosDataTable As DataTable
    Private _nomeEscolaImpressao As String
    Private _anoLectivoTexto As String
    Private _anoLectivo As Integer
    Private _moradaEscola As String
    Private _codigoPostalEscola As String
    Private _telefoneEscola As String
    Private _faxEscola As String
    Private _emailEscola As String
    ''' <summary>
    ''' This field has no underscore. It is passed explicitly to ImprimeMapa, where a parameter of
    ''' the same name shadows it.
    ''' </summary>
    Private utilizaSumarios As Boolean
    Private _periodo As Integer
    Private _todosAlunos As Boolean
    Private _tipo As DownloadContentType
    Private _extensao As String
    Private _showWarning As Boolean
    Private _comAnulados As Boolean
    Private _folhaEmBrancoSeparar As Boolean

    ''' <summary>
    ''' showWarning defaults to True, so only the email path turns warnings off. The value is stored
    ''' for AbreDoc.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO, Optional showWarning As Boolean = True)
        Dim sessao = SessionHelper.GetFromSession

        _periodo = options.Periodo
        _todosAlunos = options.TodosAlunos
        _tipo = options.Formato
        _extensao = options.Extensao
        _showWarning = showWarning
        _comAnulados = options.ComAnulacoes
        _folhaEmBrancoSeparar = options.FolhaEmBrancoSeparar

        _FK_Aluno = sessao.Report.FK_Aluno
        _FK_Matricula = sessao.Report.FK_Matricula
        _FK_Turma = sessao.Report.FK_Turma

        ' Computed before the student check, so a run that stops early still pays for this lookup.
        utilizaSumarios = sessao.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_FK_Turma)

        _matriculasAlunosSelecionados = sessao.Report.Matriculas

        ' Ends the run before the task when IsIn finds 0 among the student and enrolment ids.
        If UiExtensions.IsIn(0, sessao.Report.FK_Aluno, sessao.Report.FK_Matricula) Then
            If showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return
        End If

        ' The task runs PrintReport, then AbreDoc, and both read the fields set above.
        Dim task = New ASyncTask(300, "", Nothing)
        task.Run(AddressOf PrintReport, New DTOReport, AddressOf AbreDoc)
    End Sub

    ''' <summary>
    ''' List of Matriculas selected
    ''' </summary>
    Private _matriculasAlunosSelecionados As System.Collections.Generic.Dictionary(Of Int32, Int32)

    ''' <summary>
    ''' Students are chosen as in S16: all students by name, then selected enrolments (key is the
    ''' enrolment, value the student), then the single session student.
    ''' </summary>
    Private Sub PrintReport(ByVal dto As DTOReport)
        If (_todosAlunos) Then
            Dim list As List(Of DTOAlunoDaTurmaEDisciplina) = New TurmaServiceNovoLayout().DaListaAlunosTurma(_FK_Turma, False)

            For Each dtoAlunoDaTurmaEDisciplina As DTOAlunoDaTurmaEDisciplina In list.OrderBy(Function(x) x.NomeAluno)
                ImprimeMapa(dtoAlunoDaTurmaEDisciplina.PK_Aluno, dtoAlunoDaTurmaEDisciplina.FK_Matricula,
                    _FK_Turma, _tipo, _periodo, utilizaSumarios, dto)
            Next
        Else
            If _matriculasAlunosSelecionados IsNot Nothing AndAlso _matriculasAlunosSelecionados.Any Then
                For Each kp As KeyValuePair(Of Int32, Int32) In _matriculasAlunosSelecionados
                    ImprimeMapa(kp.Value, kp.Key, _FK_Turma, _tipo, _periodo, utilizaSumarios, dto)
                Next
            Else
                ImprimeMapa(_FK_Aluno, _FK_Matricula, _FK_Turma, _tipo, _periodo, utilizaSumarios, dto)
            End If
        End If
    End Sub

    Private Sub AbreDoc()
        ' Hides any leftover warning when running without warnings.
        If Not _showWarning Then HideWarningMessage()

        ' Publishes the pages that ImprimeMapa added and keeps the bytes for the PDF property.
        _pdf = Publish(_send, _tipo, _extensao, , _folhaEmBrancoSeparar)
    End Sub

    ''' <summary>
    ''' The utilizaSumarios parameter takes the class-wide value from PrintReport for each page.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, tipo As DownloadContentType,
                            periodo As Integer, utilizaSumarios As Boolean, dto As DTOReport)
        Dim nivelEnsino = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)

        Dim utilService = New InovarServices.EnsinoBasico.UtilService()
        Dim serviceTurma = New InovarServices.EnsinoBasico.TurmaService()

        Dim nomePeriodoSemestre As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, periodo)
        Dim lastMomento = MomentosAvaliacaoHelper.GetLastMomento(pkTurma)
        ' These defaults are replaced by the last moment in the semester branch.
        Dim momento As String = "3.ºP"

        Dim dt As New DataTable
        ' The semester branch requires semesters that year and a last moment for the class. It
        ' passes the annulments flag and replaces periodo with the moment Id.
        If Vars.SingularCases.EscolaUsaSemestres(_anoLectivo) AndAlso lastMomento IsNot Nothing Then
            dt = New InovarServices.Semestres.Relatorios.S16ex().Imprimir(pkMatricula, pkTurma, utilizaSumarios, _comAnulados, True)
            periodo = lastMomento.Id
            nomePeriodoSemestre = SemestresReportsHelper.GetNomeMomento(lastMomento.Id)
            momento = lastMomento.DesignacaoCurta
        Else
            ' The period-based exam-map source uses the given periodo and the annulments flag.
            dt = New EnsinoSecundario.ImpressoesService().ImprimirMapa016Ex(pkMatricula, periodo, pkTurma, utilizaSumarios, _comAnulados, True)
        End If


        ' The transition stays empty when no matching enrolment/class evaluation row exists.
        Dim transita = ""
        Dim avaliacaoMatriculaTurma = InovarDal.DALENSINOBASICO.DB.Select().From(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema) _
                .Where(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                .And(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()

        If avaliacaoMatriculaTurma IsNot Nothing Then
            transita = New AvaliacaoMatricula(avaliacaoMatriculaTurma.Fk_AvaliacaoMatricula).Avaliacao
        End If

        ' This uses periodo after any semester replacement.
        Dim equipa = New ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)
        Dim nomeAluno As String = New InovarServices.EnsinoBasico.AlunoService().ListarNomeAluno(pkAluno)
        Dim Alineas = ""
        ' Only the first row's Alinea is read, and the fixed legend is always appended.
        If dt.Rows.Count > 0 Then
            Alineas = dt.Rows(0)("Alinea")
        End If
        Alineas &= " SP - Situação Pendente; NP - Não Progride; NA - Não Aprovado; A - Aprovado; P - Progride; AE - Admitido Exame"
        ' Global evaluations and the transition are always shown here. The domain flags keep their
        ' S016EX.Configuracao defaults.
        Dim report As S016Ex = New S016EX(New S016EX.Construtor() With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .CicloEnsino = nivelEnsino,
            .AnoLetivo = _anoLectivoTexto,
            .Periodo = nomePeriodoSemestre,
            .NomeAluno = nomeAluno,
            .Ano = serviceTurma.DaNomeAnoTurma(pkTurma),
            .Turma = serviceTurma.DaDesignacaoTurma(pkTurma),
            .Alineas = Alineas,
            .MedidasApoio = equipa.MedidasApoio,
            .ApreciacaoGlobal = equipa.ApreciacaoGlobal,
            .Momento = momento,
            .Transita = transita
        }, New S016EX.Configuracao() With {
                                      .MostraTransita = True,
                                      .MostraAvaliacaoGlobal = True
                                  })
        ' Using disposes the report even if AddPage throws. dt is disposed afterwards only when no
        ' exception escapes.
        Using report
            report.AddSource(dt)
            ' The global-evaluation source is always added, for the enrolment at the resolved
            ' periodo.
            report.AddSourceToAvaliacaoGlobal(dto.GetAvaliacaoGlobal(pkMatricula, periodo, False))
            AddPage(report, tipo, False)
        End Using

        dt.Dispose()
    End Sub
End Class
