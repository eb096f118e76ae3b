' Builds a student information sheet for each student and merges the sheets into one PDF. Each
' sheet holds subject rows, optional parameter grades, descriptive syntheses and a transit note.
' Print requires a selected class and opens the pre-print dialog with period and content options.
' Print(data) checks the student selection and starts an ASyncTask, which runs StartASyncPrint and
' then StartUnionPagesToPrint with the same DTO. StartASyncPrint writes each student's enrolment
' and student ids into the session report before calling GenerateReport, and GenerateReport reads
' those ids to fetch and shape that student's data.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos.EB156
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class EB156 : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' Only Print(send) changes this flag; PublishWithFileName receives it at the end of a run.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Cleared only when a run stops for a missing class or student, so it keeps the previous PDF
    ''' until StartUnionPagesToPrint replaces it.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB156")
        Me.ButtonToolTip = "Ficha de Informação"
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))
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

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.fundamental_7_9_regular, NivelEnsino.fundamental_7_9_eventual, NivelEnsino.fundamental_2_ciclo}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim _dic As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded key is present, and only Turma, Aluno and Alunos are True.
            For Each needed In System.Enum.GetValues(GetType(ReportDataNeeded))
                _dic(CType(needed, ReportDataNeeded)) = False
            Next
            _dic(ReportDataNeeded.Turma) = True
            _dic(ReportDataNeeded.Aluno) = True
            _dic(ReportDataNeeded.Alunos) = True
            Return _dic
        End Get
    End Property

    Private Sub Print()
        Dim _session = SessionHelper.GetFromSession
        If _session.Report.FK_Turma = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' GenerateReport reads the dialog's answers from the PrePrintDTO, among them Periodo,
        ' ApenasModulosComNotas, ComAvaliacoesGlobais and ComParametros.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.ComAvaliacoesGlobais, PrePrint.Opcao.ApenasModulosComNotas, PrePrint.Opcao.ComModulosDeOutrosAnos, PrePrint.Opcao.Periodo, PrePrint.Opcao.ComParametros)
    End Sub

    Private Sub Print(data As PrePrintDTO)

        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim _dto = New DTOReport With {.PrePrintConfis = data}
        Dim _lista = _dto.MySession.Report.Matriculas
        ' A single student in the session is added to the selection map under its enrolment id,
        ' replacing an entry with the same key.
        If _dto.MySession.Report.FK_Aluno > 0 Then _lista(_dto.MySession.Report.FK_Matricula) = _dto.MySession.Report.FK_Aluno

        ' An empty map is allowed only when "all students" was chosen, because that list is
        ' fetched later.
        If Not data.TodosAlunos AndAlso _lista.Count = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        Dim _task = New ASyncTask(300)
        _task.Run(AddressOf StartASyncPrint, _dto, AddressOf StartUnionPagesToPrint, _dto)
    End Sub


    Private Sub StartASyncPrint(data As DTOReport)
        If data.PrePrintConfis.TodosAlunos Then
            Dim services = New TurmaService
            Dim utilService = New GLOBAL_.UtilService
            ' Unlike the explicit selection branch, "all students" keeps only students whose
            ' FK_SituacaoMatricula is in GetSituacoesMatriculado, and that list is requested again
            ' for each student tested.
            For Each l In services.DaListaAlunosTurma(data.MySession.Report.FK_Turma).Where(Function(x) utilService.GetSituacoesMatriculado.Contains(x.FK_SituacaoMatricula))
                data.MySession.Report.FK_Matricula = l.FK_Matricula
                data.MySession.Report.FK_Aluno = l.FK_Aluno
                GenerateReport(data)
            Next
        Else
            For Each item In data.MySession.Report.Matriculas
                data.MySession.Report.FK_Matricula = item.Key
                data.MySession.Report.FK_Aluno = item.Value
                GenerateReport(data)
            Next
        End If
    End Sub

    Private Sub GenerateReport(data As DTOReport)

        'Data
        Dim _service = New Impressao.EB156
        Dim _turmaService = New TurmaService

        Dim x = New MatriculaService
        ' Item2 becomes the Transita text, and Item3 is appended only when it is not Nothing and
        ' Utils.EData accepts it; Item2 "Transita" with an accepted Item3 v gives "Transita - v".
        Dim y = x.ListarAverbamentoDoAluno(data.MySession.Report.FK_Matricula, data.PrePrintConfis.Periodo)
        Dim transita = y.Item2
        If y.Item3 IsNot Nothing AndAlso Utils.EData(y.Item3) Then
            transita += " - " & y.Item3
        End If

        ' Every parameter grade in this list is later attached to the first formula only.
        Dim todosParametros As List(Of ParametroAvaliacao.DTOParametroAvaliacaoNota) = (New ParametroAvaliacaoService).DaListaParametrosPossiveisMatricula(data.MySession.Report.FK_Matricula, 0, 0, 0, data.PrePrintConfis.Periodo)

        Dim _dt As DataTable
        ' MedidasDeApoio, ApreciacaoGlobal and Observacoes are read from this same service
        ' instance after this call.
        _dt = _service.Listar(data.MySession.Report.FK_Matricula, data.PrePrintConfis.Periodo, data.PrePrintConfis.ApenasModulosComNotas, data.PrePrintConfis.ComAvaliacoesDeOutroAno)

        ' MostraTransita tests Item2 alone, so when Item2 is "" and Item3 is accepted, Transita is
        ' " - v" but the transit line is still hidden.
        Dim Construtor = New Construtor With {
            .AnoLetivo = data.MySession.AnoLectivo.Texto,
            .Periodo = data.PrePrintConfis.Periodo.ToStringPeriodo,
            .Turma = _turmaService.DaDesignacaoTurma(data.MySession.Report.FK_Turma),
            .Ano = _turmaService.DaNomeAnoTurma(data.MySession.Report.FK_Turma),
            .MedidasApoio = _service.MedidasDeApoio,
            .ApreciacaoGlobal = _service.ApreciacaoGlobal,
            .DiretoraTurma = _turmaService.DaDadosDirectorTurma(data.MySession.Report.FK_Turma).Nome,
            .Transita = transita,
            .MostraTransita = y.Item2 <> "",
            .MostraAvaliacaoGlobal = data.PrePrintConfis.ComAvaliacoesGlobais,
            .IDRelatorio = Me.NomeReduzidoRelatorio,
            .Observacoes = _service.Observacoes,
            .ComDominiosParametros = data.PrePrintConfis.ComParametros,
            .CursoEcoFinanciado = (New TurmaServiceNovoLayout).CheckTurmaFinanciadaPOPH(data.MySession.Report.FK_Turma)}
        Using rpt As New Relatorios.Alunos.EB156.Relatorio(Construtor)
            Dim formulas As List(Of Formula)
            ' Because this check sits inside the Using, leaving here still disposes the report; it
            ' also guarantees that formulas.First below finds an element.
            If _dt.Rows.Count = 0 Then Exit Sub
            formulas = _dt.ToTypedList(Of Formula)
            ' With three rows, only the first formula's ListaDados receives the parameter list.
            todosParametros.ForEach(Sub(s) formulas.First.ListaDados.Add(New Formula.Parametros With {.Parametro = s.Parametro, .Nota = s.NotaDescricao}))

            For Each _row As DataRow In _dt.Rows
                ' A formula takes a synthesis only while its ListaSintase is empty, so for each
                ' Disciplina the first row with a non-empty synthesis wins and later ones are
                ' ignored.
                If Not _row("SinteseDescritiva").ToString.NullOrEmpty Then ' sintese descritiva
                    formulas.ForEach(Sub(s) If _row("Disciplina") = s.Disciplina And s.ListaSintase.Count = 0 Then s.ListaSintase.Add(New Formula.Sintaxe With {.Nome = _row("SinteseDescritiva")}))
                End If
            Next

            rpt.SetToReport(formulas)
            AddPage(rpt, data.PrePrintConfis.Formato, False)
        End Using

    End Sub

    Private Sub StartUnionPagesToPrint(data As DTOReport)
        ' Merges the pages that GenerateReport added and names the result from
        ' NomeReduzidoRelatorio.
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, Me.NomeReduzidoRelatorio)
    End Sub

End Class
