' Exports the DL54 measures-effectiveness evaluation to Excel, either for the class selected in
' the session or for classes picked in a pre-print dialog, depending on the constructor flag.
' Print checks that a class is known, builds the dialog's option list and passes PrintAll as its
' callback. PrintAll resolves the class list and the evaluation moments, then runs the export on
' an ASyncTask, producing one workbook or a zip according to the single-file option. The finish
' step either sends the file to the user or publishes it on the bus, following _send.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarDal.IdentOrmModel
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico

Public Class EB209k
    Inherits ButtonReport
    Implements IAmReportButton
    Private _pdf As Byte()

    Private _send As Boolean = True

    Protected IDRelatorio As String = "EB209k"

    ''' <summary>
    ''' Fixed at construction; when True, the dialog lets the user choose classes and offers the
    ''' single-file option, otherwise the session's current class is used.
    ''' </summary>
    Private _mostraPrePrintTurmas As Boolean


    Public Sub New(Optional comPrePrintTurmas As Boolean = False)

        _mostraPrePrintTurmas = comPrePrintTurmas

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB209k")
        ButtonToolTip = "DL54 Avaliação da eficácia das medidas (exportação para Excel)"

        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Lets a caller suppress the download; with send False, the finished file is published as a
    ''' message instead.
    ''' </summary>
    Private Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Overloads Sub Print()

        Dim c As SessionHelper = SessionHelper.GetFromSession()
        Dim l As New List(Of Tuple(Of PrePrint.Opcao, Object()))

        ' When classes are not chosen in the dialog, a session class id of 0 leaves nothing to
        ' report on, so the dialog is never opened.
        If Not _mostraPrePrintTurmas AndAlso c.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        If _mostraPrePrintTurmas Then
            l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.EscolheTurmas, New Object() {}))
        End If

        l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodos, New Object() {}))

        ' The dialog calls this with the yes/no answer so it is stored on the options object; the
        ' extra text tells the user that observations apply only when a single moment is
        ' generated.
        Dim acaoObservacoes As Action(Of Boolean, PrePrintDTO) = Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.ComObservacoes = x
        l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Incluir observações", acaoObservacoes, True, "Apenas disponível quando gerado para um só momento"}))

        If _mostraPrePrintTurmas Then
            Dim acaoFicheiroUnico As Action(Of Boolean, PrePrintDTO) = Sub(x As Boolean, opcoes As PrePrintDTO) opcoes.ExcelFicheiroUnico = x
            l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.SimNao, New Object() {"Gerar num só ficheiro", acaoFicheiroUnico, True}))
        End If

        PrePrint.Open(AddressOf PrintAll, l.ToArray)

    End Sub

    Private Sub PrintAll(conf As PrePrintDTO)

        Dim c As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim t As New List(Of DTOTurmas)

        If _mostraPrePrintTurmas Then
            t = conf.TurmasEscolhidas
        Else
            ' Professional-course classes are named through the professional DAL using the
            ' configured curricular year, and all others through the basic-education TurmaService;
            ' the AppItem tag records which kind each class is.
            If c.Report.AppItemTurma = AppItem.Profissional Then
                Dim s As New InovarProfissionalDAL.DAL.TurmaService
                Dim nome = s.DaNomeDaTurma(c.Report.FK_Turma, app.Config_profissional.AnoCurricular123)
                t.Add(New DTOTurmas(c.Report.FK_Turma, nome) With {.AppItem_ = AppItem.Profissional})
            Else
                Dim s As New TurmaService
                Dim nome = s.DaNomeTurmaComAno(c.Report.FK_Turma, " ", "")
                t.Add(New DTOTurmas(c.Report.FK_Turma, nome) With {.AppItem_ = AppItem.EnsinoBasico})
            End If
        End If

        ' Reached when the dialog returned no classes.
        If Not t.Any Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        Dim ano = c.AnoLectivo.Inteiro
        Dim numeroPauta = app.Config.NumPautaTurmaProcesso
        Dim comObs = conf.ComObservacoes

        Dim momentosSelecionados As New List(Of OrganizacaoPeriodo)
        ' Explicitly chosen moments take precedence; otherwise the moments are derived from the
        ' chosen classic periods.
        If conf.Momentos IsNot Nothing AndAlso conf.Momentos.Any Then
            momentosSelecionados = conf.Momentos
        Else
            momentosSelecionados = MomentosDeAvaliacaoHelper.MomentoWithAtivo.GetMomentosFromPeriodosClassicosSimples(conf.Periodos)
        End If

        ' Both lambdas capture this variable, so the bytes assigned by the start step are the ones
        ' the finish step sends.
        Dim file As Byte()
        Dim task As New ASyncTask(300, "", Nothing)
        ' The single-file option is only added to the dialog when classes are chosen there; both
        ' branches use the same classes, moments, pauta-number setting and observations flag.
        If conf.ExcelFicheiroUnico Then
            task.Run(Sub() file = StartPrint(t, ano, momentosSelecionados, numeroPauta, comObs),
                 Sub() FinishPrint(file))
        Else
            task.Run(Sub() file = StartPrint_Zip(t, ano, momentosSelecionados, numeroPauta, comObs),
                 Sub() FinishPrintZip(file))
        End If


    End Sub

    Private Function StartPrint_Zip(turmas As List(Of DTOTurmas), anoLetivo As Integer, momentosSelecionados As List(Of OrganizacaoPeriodo), numProcesso As Boolean, obs As Boolean) As Byte()

        Return DL54.DL54_AvaliacaoExcelService.GetZip(turmas, anoLetivo, momentosSelecionados, numProcesso, obs)


    End Function


    ''' <summary>
    ''' Sends the zip under the report's short name with a .zip extension, or, when _send is False,
    ''' publishes it tagged with the session id.
    ''' </summary>
    Private Sub FinishPrintZip(file As Byte())
        If _send Then
            SendFile(file, NomeReduzidoRelatorio & ".zip", DownloadContentType.PDF)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, file, NomeReduzidoRelatorio, ".zip", DownloadContentType.PDF))
        End If
    End Sub


    Private Function StartPrint(turmas As List(Of DTOTurmas), anoLetivo As Integer, momentosSelecionados As List(Of OrganizacaoPeriodo), numProcesso As Boolean, obs As Boolean) As Byte()

        Return DL54.DL54_AvaliacaoExcelService.GetExcel(turmas, anoLetivo, momentosSelecionados, numProcesso, obs)


    End Function

    Private Sub FinishPrint(file As Byte())
        If _send Then
            SendFile(file, NomeReduzidoRelatorio & ".xlsx", DownloadContentType.Excel)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, file, NomeReduzidoRelatorio, ".xlsx", DownloadContentType.Excel))
        End If
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(item) = False
            Next
            Return r
        End Get
    End Property


    ''' <summary>
    ''' Offered for seven teaching levels, from pre-school to secondary.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.PreEscolar, NivelEnsino.Primario, NivelEnsino.BasicoDoisCEB, NivelEnsino.BasicoTresCEB, NivelEnsino.EBPrimarioMaisInfantario, NivelEnsino.Secundario, NivelEnsino.EBTresCEBMaisSecundario}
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


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Nothing
        End Get
    End Property

End Class
