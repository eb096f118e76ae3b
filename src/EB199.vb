' Report button whose click checks that a meeting key and the session's class are set, asks for
' print options in a JEscolhe_SeparaActaReuniao dialog, and then renders the report on an
' ASyncTask. Control runs from Print to the dialog's callback PrePrint, which builds the service
' input and hands StartPrintAsync and FinishPrint to the task. _send, set by Print(send) before
' the dialog opens, is read only when FinishPrint publishes, and the result is stored in _pdf for
' the PDF property.
Imports i9.Services.Reports
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared

Public Class EB199
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Starts as True, so a plain click, which reaches the parameterless Print, publishes with
    ''' True; Print(send) overwrites it and the new value stays for later clicks.
    ''' </summary>
    Private _send As Boolean = True



    ''' <summary>
    ''' Nothing until FinishPrint has run; afterwards it holds what PublishWithFileName returned for
    ''' the latest run.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB199")
        ButtonToolTip = "Atas de reuniões com EE"
        ' A click goes straight to the private Print, so it never touches _send.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' This runs DevolveNomeRelatorioComCertificacao again on ButtonText, which the
            ' constructor already built with that same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Empty array: no teaching levels are declared for this report.
            Return {}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded member gets a key set to False, so callers can index any
            ' member; only Turma is then switched on.
            For Each i As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(i) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            Return ret
        End Get
    End Property

    Private Sub Print()
        Dim user As SessionHelper = SessionHelper.GetFromSession

        ' A zero in either key means nothing can be printed, so the warning is shown and no dialog
        ' opens.
        If (ReportingHelper.PK_ReuniaoEncarregadoEducacao = 0 OrElse user.Report.FK_Turma = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If
        Dim fescolhe = New JEscolhe_SeparaActaReuniao
        ' The callback is wired before ShowDialog; PrePrint runs only through this delegate.
        fescolhe.SelecionouOpcoes = AddressOf PrePrint
        fescolhe.PopulateForm({0}.ToList(), False, False, False, "Nome reduzido dos alunos")
        fescolhe.ShowDialog()
    End Sub

    Private Sub PrePrint(folhaSeparada As Boolean, comrodape As Boolean, tipo As DownloadContentType, extensao As String, lDisciplinas As List(Of Integer), comAnexo As Boolean, comDataImpressao As Boolean, logosUsamConfigGeral As Boolean, nomeReduzido As Boolean)
        Dim p As InovarServices.EnsinoBasico.Impressao.EB199.Input
        Me.Cursor = Cursors.WaitCursor
        Dim user As SessionHelper = SessionHelper.GetFromSession
        ' The meeting key, school year and class are read here, so later changes to them do not
        ' affect this run.
        p = Reports.EB199.GetDtoInput(ReportingHelper.PK_ReuniaoEncarregadoEducacao, user.AnoLectivo.Inteiro, user.Report.FK_Turma, folhaSeparada, comrodape, comAnexo, comDataImpressao, tipo, nomeReduzido)

        Dim tarefa = New ASyncTask()
        ' The lambdas capture p, tipo and extensao; StartPrintAsync adds the rendered page and
        ' FinishPrint then publishes.
        tarefa.Run(Sub() StartPrintAsync(p), Sub() FinishPrint(tipo, extensao))
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub StartPrintAsync(opcoes As InovarServices.EnsinoBasico.Impressao.EB199.Input)
        Dim iReport = New InovarServices.EnsinoBasico.Impressao.EB199
        AddPage(iReport.Imprime(opcoes), opcoes.Formato)
    End Sub

    Private Sub FinishPrint(tipo As DownloadContentType, extensao As String)
        ' Uses _send as it is when the task finishes, not as it was at click time.
        _pdf = PublishWithFileName(_send, tipo, extensao, NomeReduzidoRelatorio)
    End Sub


End Class
