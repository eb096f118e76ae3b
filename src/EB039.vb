' Produces a per-student behaviour record report as PDF pages, either from a button click or from
' a direct communications call. A click runs the parameterless Print. It checks the session for a
' selected class and student, then opens an options dialog. The dialog calls back
' Print(PrePrintDTO), which runs an async task that builds one page per enrolment and then
' publishes the pages into _pdf. GenerateReport fetches an enrolment's behaviour records and hands
' them to one of two layouts, depending on whether behaviour grades are shown. PrintComunicacoes
' builds pages the same way, synchronously, with whole-year dates and no dialog.
Imports Relatorios.Alunos.EB039
Imports Relatorios.Alunos
Imports InovarServices.EnsinoBasico.Impressao
Imports i9.Services.Reports

Public Class EB039
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IAmReportComunicacoes

    ''' <summary>
    ''' Session snapshot read at the start of each print path; PrintComunicacoes takes it from the
    ''' supplied DTOReport instead of the current session.
    ''' </summary>
    Private _mysession As SessionHelper

    ''' <summary>
    ''' Passed to PublishWithFileName; set by Print(send) and PrintComunicacoes, and otherwise keeps
    ''' its last value.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Result of the last publish, exposed through the PDF property.
    ''' </summary>
    Private _pdf() As Byte

#Region " Construtor "

    '' Construtor
    Public Sub New()
        ' The short name also feeds NomeReduzidoRelatorio, and the tooltip is what
        ' NomeExtensoRelatorio returns.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB039")
        Me.ButtonToolTip = "Registo de Comportamento Por Aluno"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

#Region " Sub-Classes Privadas "

    ''' <summary>
    ''' Carries the dialog options and a DTOReport into the async worker; StartASyncPrint reads
    ''' class, year and selection from dtoReport.MySession.
    ''' </summary>
    Private Class MyData

        Private _Config As PrePrintDTO
        Private _dtoReport As DTOReport

        Public Property Config As PrePrintDTO
            Get
                Return Me._Config
            End Get
            Set(ByVal value As PrePrintDTO)
                Me._Config = value
            End Set
        End Property

        Public Property dtoReport() As DTOReport
            Get
                Return _dtoReport
            End Get
            Set(ByVal value As DTOReport)
                _dtoReport = value
            End Set
        End Property

        Public Sub New()
            Me.dtoReport = New DTOReport()
        End Sub

        Public Sub New(ByVal dto As DTOReport)
            Me.dtoReport = dto
        End Sub

    End Class

#End Region

#Region "IAmReportButton interface"

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Interface entry point: records the send flag, then runs the same validation and dialog flow
    ''' as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        'Somente estava sendo enviado Report sem os dados, adicionei Me.Print() 12/02/2021
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() _
    Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) _
    Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value starts as False, so only the three set below are
            ' reported as required and any other enum member counts as not needed.
            For Each vEnumCode As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(vEnumCode) = False
            Next
            dict(ReportDataNeeded.Turma) = True
            dict(ReportDataNeeded.Aluno) = True
            dict(ReportDataNeeded.Alunos) = True
            Return dict
        End Get
    End Property
#End Region

#Region " Métodos Privados "

    Private Sub Print()

        ' The click message goes out before any validation, so it is published even when a warning
        ' stops the print.
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
        _mysession = SessionHelper.GetFromSession()

        If _mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Blocks only when there is neither a single current enrolment nor a multi-selection; for
        ' example, FK_Matricula = 0 with three entries in Matriculas proceeds.
        If _mysession.Report.FK_Matricula = 0 AndAlso _mysession.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.MostraGrausComportamento, PrePrint.Opcao.GrausDeComportamento, PrePrint.Opcao.TodosAlunos)


    End Sub
    Private Sub Print(opcoes As PrePrintDTO)

        ' The first delegate builds pages through AddPage and the second publishes the pages added
        ' so far.
        Dim asyncTask As New ASyncTask(300, "", Nothing)
        Dim dados As New MyData With {.Config = opcoes}

        asyncTask.Run(
            Sub()
                StartASyncPrint(dados)
            End Sub,
            Sub()
                StartUnionPagesToPrint(opcoes)
            End Sub
        )
    End Sub

    Private Sub StartASyncPrint(data As MyData)
        Dim idTurma As Integer = data.dtoReport.MySession.Report.FK_Turma
        Dim ano As Integer = data.dtoReport.MySession.AnoLectivo.Inteiro
        Dim anoLetivoTexto As String = data.dtoReport.MySession.AnoLectivo.Texto

        ' Only the grade numbers of the chosen behaviour grades are passed on to the service.
        Dim listId As List(Of Integer) = data.Config.GrausDeComportamento.Select(Function(x) x.Grau).ToList
        ' Copies the session's selection into a new dictionary, so adding the current enrolment
        ' below leaves Report.Matriculas unchanged; keys are enrolment IDs and only they are used.
        Dim selecteds As New Dictionary(Of Integer, Integer)(data.dtoReport.MySession.Report.Matriculas)
        ' The indexer adds or overwrites, so the current enrolment, when one is selected, is
        ' always in the loop below and appears only once, even if Matriculas already held it.
        If data.dtoReport.MySession.Report.FK_Matricula <> 0 Then
            selecteds(data.dtoReport.MySession.Report.FK_Matricula) = data.dtoReport.MySession.Report.FK_Aluno
        End If

        If data.Config.TodosAlunos Then
            For Each aluno In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaAlunosTurma(idTurma, False)).OrderBy(Function(x) x.NomeAluno)
                GenerateReport(aluno.FK_Matricula, idTurma, anoLetivoTexto, ano, data.Config.DataInicio, data.Config.DataTermo,
                       data.Config.ComGrausComportamento, listId)
            Next
        Else
            For Each item In selecteds
                GenerateReport(item.Key, idTurma, anoLetivoTexto, ano, data.Config.DataInicio, data.Config.DataTermo,
                               data.Config.ComGrausComportamento, listId)
            Next
        End If

    End Sub

    Private Sub StartUnionPagesToPrint(config As PrePrintDTO)
        ' Publishes the pages accumulated by AddPage under the report's short name and keeps the
        ' returned bytes.
        _pdf = Me.PublishWithFileName(_send, config, Me.NomeReduzidoRelatorio)
    End Sub

    Private Sub GenerateReport(idMatricula As Integer, idTurma As Integer, anoLetivoTexto As String, anoLetivo As Integer, dataInicio As Date, dataTermo As Date, comGrausComportamento As Boolean, graus As List(Of Integer))
        Dim dto = (New InovarServices.EnsinoBasico.ImpressoesComportamentosAluno).ImprimirComportamentoAluno_EB039(idMatricula, dataInicio, dataTermo, anoLetivo, idTurma, comGrausComportamento, graus)
        ' An enrolment with no records in the period adds no page at all; if no enrolment has any,
        ' the publish step gets no pages.
        If dto.Comportamentos.Any Then
            ' ComGrausComportamento picks the EB039b layout, which adds a grade column and the
            ' grade legend; otherwise the plain EB039 layout is used.
            If comGrausComportamento Then
                ComComportamento(idTurma, anoLetivoTexto, dto)
            Else
                SemComportamento(idTurma, anoLetivoTexto, dto)
            End If
        End If
    End Sub

    Private Sub SemComportamento(idTurma As Integer, anoLetivoTexto As String,
                              dados As InovarServices.EnsinoBasico.ImpressoesComportamentosAluno.ImpressoesComportamentosAlunoObject)

        Dim escolaService As New InovarServices.GLOBAL_.EscolaService
        Dim servicoTurma As New InovarServices.EnsinoBasico.TurmaService

        Dim ro As New List(Of Formula)
        Dim cround As New Construtor With {.AnoLetivo = anoLetivoTexto, _
                                           .Escola = escolaService.DaNomeEscolaPelaTurma(idTurma), .Turma = servicoTurma.DaNomeTurmaComAno(idTurma, True)}

        For Each item In dados.Comportamentos

            ro.Add(New Formula With {.Aluno = item.Aluno, _
                                     .Data = item.Data, _
                                     .Disciplina = item.Disciplina, _
                                     .Docente = item.Docente, _
                                     .NumProcesso = item.NumProcesso, _
                                     .TextoComportamento = item.TextoComportamento})
        Next

        ' The report object is disposed as soon as AddPage returns.
        Using rc As New Global.Relatorios.Alunos.EB039.Relatorio(cround)
            rc.SetToReport(ro)
            Me.AddPage(rc)
        End Using
    End Sub
    Private Sub ComComportamento(idTurma As Integer, anoLetivoTexto As String,
                             dados As InovarServices.EnsinoBasico.ImpressoesComportamentosAluno.ImpressoesComportamentosAlunoObject)

        Dim escolaService As New InovarServices.GLOBAL_.EscolaService
        Dim servicoTurma As New InovarServices.EnsinoBasico.TurmaService

        ' Same row mapping as SemComportamento plus the grade, so both layouts list identical rows
        ' apart from that column.
        Dim ro As New List(Of EB039b.Formula)
        ' TemGrausConfigurados is always True here and the legend comes from the service result.
        Dim cround As New EB039b.Construtor With {.AnoLetivo = anoLetivoTexto, _
                                           .Escola = escolaService.DaNomeEscolaPelaTurma(idTurma), .Turma = servicoTurma.DaNomeTurmaComAno(idTurma, True), .TemGrausConfigurados = True, .ConfiguracaoGraus = dados.LegendaGraus}

        For Each item In dados.Comportamentos

            ro.Add(New EB039b.Formula With {.Aluno = item.Aluno, _
                                     .Data = item.Data, _
                                     .Disciplina = item.Disciplina, _
                                     .Docente = item.Docente, _
                                     .NumProcesso = item.NumProcesso, _
                                     .TextoComportamento = item.TextoComportamento, _
                                     .Grau = CStr(item.Grau)})
        Next

        Using rc As New EB039b.Relatorio(cround)
            rc.SetToReport(ro)
            Me.AddPage(rc)
        End Using
    End Sub


#End Region

#Region " Mensagens diretas "

    ''' <summary>
    ''' Recebe a mensagem de impressões realizadas por comunicações com Alunos de Comportamento.
    ''' </summary>
    ''' <param name="send">Indica se a mensagem é enviada.</param>
    ''' <param name="idMatricula">Matrícula do Aluno.</param>
    ''' <param name="idAluno">Id do Aluno.</param>
    ''' <param name="idTurma">Id da Turma.</param>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clears pages and the last PDF so nothing from an earlier click or call is merged into
        ' this output.
        Me.ClearPages()
        _pdf = Nothing
        _send = send

        _mysession = dtoR.MySession
        HideWarningMessage()

        ' The period runs from AnoLectivo.Inicio1PGlobal to AnoLectivo.Fim3PGlobal of the session
        ' year; other options keep PrePrintDTO's defaults.
        Dim config As New PrePrintDTO With {.DataInicio = _mysession.AnoLectivo.Inicio1PGlobal, .DataTermo = _mysession.AnoLectivo.Fim3PGlobal}
        ' Generates only the given enrolment, with no grade list, and then publishes synchronously
        ' instead of through ASyncTask.
        GenerateReport(idMatricula, idTurma, _mysession.AnoLectivo.Texto, _mysession.AnoLectivo.Inteiro, config.DataInicio, config.DataTermo, config.ComGrausComportamento, Nothing)
        StartUnionPagesToPrint(config)
    End Sub

#End Region

End Class
