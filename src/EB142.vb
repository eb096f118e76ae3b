' Prints the grade proposals of the students in one discipline of the session's class. EB142
' prints interim proposals (IsIntercalar True), and EB143 prints final proposals by flipping that
' flag and its labels. Print picks the semester layout when the class has a valid semester
' organization and the school uses semesters in the session year, and the period layout otherwise.
' Both layouts fill the same seven-column table (process number, name, situation, Nota1 to Nota4)
' and pass it with column labels to the EB143 report, whose bytes land in PDF. For final
' proposals, blank grades are shown as dashes.
Imports InovarServices
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarDal.IdentOrmModel
Imports InovarServices.DALDTOs
Imports System.Linq
Imports System.Runtime.CompilerServices

''' <summary>
''' EB142
''' </summary>
Public Class EB142
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region " EB-142 "

#Region " Properties "

    ''' <summary>
    ''' Send flag for publishing. It is True until Print(send) sets it, and that value is kept for
    ''' later clicks.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Selects interim versus final proposal queries and semester labels, and decides whether blank
    ''' grades become dashes.
    ''' </summary>
    Private _IsIntercalar As Boolean
    Public Property IsIntercalar As Boolean
        Get
            Return _IsIntercalar
        End Get
        Set
            _IsIntercalar = Value
        End Set
    End Property
#End Region

    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB142")
        Me.ButtonToolTip = "Propostas avaliações intercalares disciplinas"
        ' Defaults to interim proposals; the EB143 constructor sets this to False after this
        ' constructor runs.
        Me.IsIntercalar = True

        SetActionToPrintClick(AddressOf Print)
    End Sub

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
        Print()
    End Sub

    Public Sub AlterarVisibilidade(idTurma As Integer, idProfessor As Integer)
        Dim servicoTurma As New TurmaServiceNovoLayout
        ' The button is shown only when the service confirms that the professor is director of
        ' that class.
        Me.Visible = servicoTurma.VerificaDirectorTumaDaTurma(idTurma, idProfessor)
    End Sub

#Region "03-04-2019"


    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each need As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(need) = False
            Next
            Return result
        End Get
    End Property


#End Region


    Private Sub Print()
        Dim report As New DTOReport

        Dim turmaId As Integer = report.MySession.Report.FK_Turma

        Dim h As New MomentosDeAvaliacaoHelper(turmaId)

        ' All three conditions must hold for the semester layout. A missing or invalid semester
        ' configuration falls back to periods even in a school that uses semesters.
        If h.configSemestre IsNot Nothing AndAlso h.configSemestre.IsOrganizacaoValida() AndAlso
                       Vars.SingularCases.EscolaUsaSemestres(report.MySession.AnoLectivo.Inteiro) Then
            PrintReportSemestres(h)
        Else
            PrintReportPeriodos()
        End If
    End Sub

    Private Sub PrintReportPeriodos()
        Dim report As New DTOReport
        Dim servico As New TurmaServiceNovoLayout
        Dim sImpressoes As New ImpressoesServiceNovoLayout
        Dim sTurmas As New InovarServices.EnsinoBasico.TurmaService
        Dim sTurma As New TurmaServiceNovoLayout
        Dim sUtil As New InovarServices.GLOBAL_.UtilService

        Dim turmaId As Integer = report.MySession.Report.FK_Turma

        Me.Cursor = Cursors.WaitCursor
        Dim dtoAlunosPropostasAvaliacao As List(Of DTOAlunoPropostaAvaliacao)
        If IsIntercalar Then
            dtoAlunosPropostasAvaliacao = sTurma.DaListaDeAlunosComPropostasAvaliacaoIntercalar(
                                turmaId,
                                report.MySession.Report.IDsOfertaTurnoProfessor,
                                report.MySession.Report.FK_Disciplina)
        Else
            dtoAlunosPropostasAvaliacao = sTurma.DaListaDeAlunosComPropostasAvaliacao(
                                turmaId,
                                report.MySession.Report.IDsOfertaTurnoProfessor,
                                report.MySession.Report.FK_Disciplina)
        End If
        ' An empty list only warns and exits, leaving PDF with whatever value it held before.
        If dtoAlunosPropostasAvaliacao.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' Students are ordered by the shared helper using name, order number and process number
        ' before any row is built, so the table follows that order.
        Utils.SetStudentsSorted(dtoAlunosPropostasAvaliacao, Function(x) x.Nome, Function(x) x.NumeroOrdem, Function(x) x.Processo)

        Dim dt As DataTable
        dt = BuildDataTableStructure()
        Dim turma As String = sTurmas.DaNomeTurmaComAno(turmaId)

        For Each Aluno In dtoAlunosPropostasAvaliacao

            ' The situation shown is the registration situation, unless the helper reports the
            ' discipline as the main situation; then the discipline-level situation replaces it.
            Dim situacaoMProcesso = Utils.GetMainSituationBetweenRegistryAndDiscipline(Aluno.FK_SituacaoDaMatricula)
            Dim message = Aluno.SituacaoDaMatricula
            If situacaoMProcesso = Utils.SituacaoAlunoPrimaria.Disciplina Then message = Aluno.Situacao

            ' The period layout always fills three grades and an empty string for Nota4, so in
            ' final proposals Nota4 also becomes dashes.
            dt.Rows.Add(Aluno.Processo, Aluno.Nome,
                        message,
                        Aluno.NotaProposta1Periodo, Aluno.NotaProposta2Periodo, Aluno.NotaProposta3Periodo, "")
        Next

        If Not IsIntercalar Then
            SetTracosEmNotasVazias(dt)
        End If

        Dim listaDePeriodos = {"1º Período",
                               "2º Período",
                               "3º Período"}.ToList()
        Dim rpt As New Relatorios.Alunos.EB143(
                            (New Relatorios.Alunos.EB143.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio, .Disciplina = report.MySession.Report.Reporting_Nome_Disciplina,
                            .AnoLetivo = report.MySession.AnoLectivo.Texto, .Turma = turma}), listaDePeriodos)
        rpt.AddSource(dt)

        _pdf = PublishWithFileName(
                        rpt, _send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub PrintReportSemestres(helper As MomentosDeAvaliacaoHelper)
        Dim report As New DTOReport
        Dim listaDeSemestres As New List(Of String)

        Dim momento As MomentosDeAvaliacaoHelper.Momento
        If IsIntercalar Then
            momento = helper.GetAllMomentosIntercalarParaMenu()
            ' Column labels follow the moments returned by the helper: the short interim name for
            ' interim proposals, the plain designation otherwise.
            listaDeSemestres = momento.momentos.Select(Function(x) x.DesignacaoExtensaIntercalarCurta).ToList()
        Else
            momento = helper.GetAllMomentosParaMenu()
            listaDeSemestres = momento.momentos.Select(Function(x) x.Designacao).ToList()
        End If


        Dim sTurma As New InovarServices.EnsinoBasico.TurmaService

        Dim turmaId As Integer = report.MySession.Report.FK_Turma
        Dim IDsOfertaTurno As List(Of Integer) = report.MySession.Report.IDsOfertaTurnoProfessor
        Dim matrizId As Integer = report.MySession.Report.FK_MatrizCurricular
        ' Proposals are queried for the same moments whose labels were taken just above.
        Dim lista As List(Of Semestres.DTOAlunoPropostaAvaliacao) =
                Semestres.AvaliacaoPropostasService.GetPropostas(IsIntercalar, turmaId, IDsOfertaTurno, matrizId,
                                         momento.momentos, "", "")

        If lista.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        Utils.SetStudentsSorted(lista, Function(x) x.Nome, Function(x) x.NumeroOrdem, Function(x) x.Processo)

        Dim dt As DataTable
        dt = BuildDataTableStructure()

        For Each Aluno In lista
            Dim linha As New List(Of Object)

            Dim situacaoMProcesso = Utils.GetMainSituationBetweenRegistryAndDiscipline(Aluno.FK_SituacaoDaMatricula)
            Dim message = Aluno.SituacaoDaMatricula
            If situacaoMProcesso = Utils.SituacaoAlunoPrimaria.Disciplina Then message = Aluno.Situacao

            linha.AddRange({Aluno.Processo, Aluno.Nome, message})
            ' Grades are appended in the order of the student's evaluations. With two semesters,
            ' Nota3 and Nota4 stay null. More than four evaluations would exceed the seven columns
            ' and make Rows.Add throw.
            For Each aval In Aluno.Avaliacoes
                linha.Add(aval.NotaProposta)
            Next
            dt.Rows.Add(linha.ToArray())
        Next

        If Not IsIntercalar Then
            SetTracosEmNotasVazias(dt)
        End If

        Dim turmaComAno As String = sTurma.DaNomeTurmaComAno(turmaId)
        Dim rpt As New Relatorios.Alunos.EB143(
                            (New Relatorios.Alunos.EB143.Construtor() With {.IDRelatorio = NomeReduzidoRelatorio, .Disciplina = report.MySession.Report.Reporting_Nome_Disciplina,
                            .AnoLetivo = report.MySession.AnoLectivo.Texto, .Turma = turmaComAno}), listaDeSemestres)
        rpt.AddSource(dt)

        _pdf = PublishWithFileName(
                        rpt, _send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SetTracosEmNotasVazias(dt As DataTable)
        ' Null, empty and whitespace-only grades all match the filter, so a value of ' ' or DBNull
        ' becomes '--'.
        dt.SetValue("Nota1", "--", "TRIM(ISNULL(Nota1, '')) = ''")
        dt.SetValue("Nota2", "--", "TRIM(ISNULL(Nota2, '')) = ''")
        dt.SetValue("Nota3", "--", "TRIM(ISNULL(Nota3, '')) = ''")
        dt.SetValue("Nota4", "--", "TRIM(ISNULL(Nota4, '')) = ''")
    End Sub

    ''' <summary>
    ''' Shared, so it needs no instance. Every column is String, so text grades and the '--'
    ''' placeholder share one type.
    ''' </summary>
    Friend Shared Function BuildDataTableStructure() As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("NProcesso", GetType(String))
        dt.Columns.Add("Nome", GetType(String))
        dt.Columns.Add("Situacao", GetType(String))
        dt.Columns.Add("Nota1", GetType(String))
        dt.Columns.Add("Nota2", GetType(String))
        dt.Columns.Add("Nota3", GetType(String))
        dt.Columns.Add("Nota4", GetType(String))

        dt.AcceptChanges()
        Return dt
    End Function

#End Region

End Class
Public Class EB143
    Inherits EB142

    Public Sub New()
        MyBase.New()

        ' Runs after EB142's constructor, so these values replace the interim name, tooltip and
        ' flag.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB143")
        Me.ButtonToolTip = "Propostas avaliações disciplinas"
        Me.IsIntercalar = False
    End Sub

End Class
Public Class EB144
    Inherits EB114
    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB144")
        Me.ButtonToolTip = "Relação de sumários não elaborados por professor/turma"
    End Sub

    ''' <summary>
    ''' Overrides the report factory inherited from EB114 to return an EB144 report built with
    ''' default Construtor settings.
    ''' </summary>
    Public Overrides Function GetReportType() As Telerik.Reporting.Report
        Return New Relatorios.Alunos.EB144(New Relatorios.Alunos.EB144.Construtor)
    End Function

End Class
