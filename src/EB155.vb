' Builds one report page per student from a class's absence listing and merges the pages into a
' single PDF. A click runs the parameterless Print, which checks that the session has a class and
' opens the pre-print dialog. The dialog's choice comes back to Print(data), which checks the
' student selection and starts an ASyncTask. That task runs StartASyncPrint, which calls
' GenerateReport once per student by overwriting FK_Matricula and FK_Aluno on the DTO's session
' report. It then runs StartUnionPagesToPrint, which publishes the pages into _pdf.
Imports Relatorios.Alunos.EB155
Imports Relatorios.Common
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class EB155 : Inherits ButtonTelerik : Implements IAmReportButton

    ''' <summary>
    ''' Only Print(send) changes this flag, so it keeps its last value for later clicks; it is
    ''' handed to PublishWithFileName at the end of a run.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Cleared when a run stops for a missing class or student; otherwise it keeps the previous
    ''' result until StartUnionPagesToPrint replaces it.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB155")
        Me.ButtonToolTip = "Registo de faltas por aluno / módulo"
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

    ''' <summary>
    ''' Lets callers outside the button click set the send flag and then follow the same path as a
    ''' click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.fundamental_7_9_regular}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is entered as False first, so any key can be indexed;
            ' only Turma, Aluno and Alunos end up True.
            Dim _dic As New Dictionary(Of ReportDataNeeded, Boolean)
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
        ' A class id of 0 means no class is selected, so the run stops before the dialog opens.
        If _session.Report.FK_Turma = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        _session.Report.FK_Matricula = _session.Report.FK_Matricula
        _session.SetToSession()
        ' Print(data) is the callback, so nothing further happens until the dialog returns its
        ' options.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodosAlunos)
    End Sub

    Private Sub Print(data As PrePrintDTO)

        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim _dto = New DTOReport With {.PrePrintConfis = data}
        Dim _lista = _dto.MySession.Report.Matriculas
        ' A single student chosen in the session is put into the selection map under its enrolment
        ' id, replacing any entry with that key; FK_Matricula 12 with FK_Aluno 40 gives the entry
        ' 12 → 40.
        If _dto.MySession.Report.FK_Aluno > 0 Then _lista(_dto.MySession.Report.FK_Matricula) = _dto.MySession.Report.FK_Aluno

        ' With "all students" an empty map is accepted because the class list is fetched later.
        If Not data.TodosAlunos AndAlso _lista.Count = 0 Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        Dim _task = New ASyncTask(300)
        _task.Run(AddressOf StartASyncPrint, _dto, AddressOf StartUnionPagesToPrint, _dto)
    End Sub

    Private Sub StartASyncPrint(data As DTOReport)
        ' Each iteration overwrites the ids on the shared session report before calling
        ' GenerateReport, which is how GenerateReport knows which student to render.
        If data.PrePrintConfis.TodosAlunos Then
            Dim services = New TurmaService
            For Each l In services.DaListaAlunosTurma(data.MySession.Report.FK_Turma)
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
        Dim _service = New Impressao.EB155
        Dim _turmaService = New TurmaService

        Dim _dt As DataTable = New DataTable
        _dt = _service.Listar(data.MySession.Report.FK_Turma, data.MySession.Report.FK_Aluno)

        ' A student with no rows adds no page at all.
        If _dt.Rows.Count = 0 Then Exit Sub

        Dim Construtor = New Construtor With {
            .Ano = _turmaService.DaNomeAnoTurma(data.MySession.Report.FK_Turma),
            .AnoLetivo = data.MySession.AnoLectivo.Texto,
            .Certificacao = "",
            .IDRelatorio = Me.NomeReduzidoRelatorio,
            .TotalFaltasPorTipo = _service.ListarContagemDeFaltasTotal(),
            .Turma = _turmaService.DaDesignacaoTurma(data.MySession.Report.FK_Turma)
        }
        Using rpt As New Relatorios.Alunos.EB155(Construtor)
            rpt.AddSource(_dt)
            AddPage(rpt, data.PrePrintConfis.Formato, False)
        End Using

    End Sub

    Private Sub StartUnionPagesToPrint(data As DTOReport)
        _pdf = PublishWithFileName(_send, data.PrePrintConfis, Me.NomeReduzidoRelatorio)
    End Sub

End Class
