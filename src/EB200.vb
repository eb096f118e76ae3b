' Report button that asks through PrePrint for a date and an output format, then builds the report
' on an ASyncTask and publishes it. The click runs Print, whose options go to PrePrint.Open.
' PrePrint.Open calls StartPrinting with a PrePrintDTO, and StartPrinting wraps that DTO with the
' caller IP in one DTOReport. The task runs StartPrint and then FinishPrint on that same
' DTOReport. StartPrint fills the service input from the session's school year and the chosen
' date, and FinishPrint stores the published bytes in _pdf.
Imports i9.Services.Reports

Public Class EB200
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' True by default for plain clicks; Print(send) replaces it before the options window opens.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB200")
        ButtonToolTip = "Alunos com vacinas que prescreveram"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each i As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(i) = False
            Next
            ' Every ReportDataNeeded member stays False, so this report asks its caller for none
            ' of them.
            Return ret
        End Get
    End Property

    Private Sub Print()
        ' Prompt text handed to the Data option as its argument.
        Dim msg As String = "Data a considerar para a verificação"
        ' Each tuple pairs an option with its arguments: Data gets the prompt, PDF_DOC_Excel gets
        ' none.
        Dim configs = {Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Data, {msg}),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, {})}
        PrePrint.Open(AddressOf StartPrinting, configs)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        ' The caller IP is read here, before the task starts, and travels to StartPrint inside
        ' param.
        Dim param As New DTOReport With {.PrePrintConfis = data, .IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)}
        Dim tarefa = New ASyncTask()
        ' The same param instance goes to both steps, so FinishPrint publishes with the Formato
        ' and Extensao the user picked.
        tarefa.Run(AddressOf StartPrint, param, AddressOf FinishPrint, param)
    End Sub

    Private Sub StartPrint(param As DTOReport)
        ' School year and date come from param, not from a fresh SessionHelper call.
        Dim dto As New InovarServices.EnsinoBasico.Impressao.EB200.Input With {
                .AnoLetivo = param.MySession.AnoLectivo.Inteiro,
                .AnoLetivoTexto = param.MySession.AnoLectivo.Texto,
                .Data = param.PrePrintConfis.Data,
                .Id = Me.NomeReduzidoRelatorio,
                .ContentType = param.PrePrintConfis.Formato
        }
        Dim iReport As New InovarServices.EnsinoBasico.Impressao.EB200
        ' Short name, a space, then the tooltip text.
        Dim degredo As String = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        ' The service gets the input, caller IP, a fixed string, the combined name and the user's
        ' entity from RGPD_Helper; the page is added in the chosen format.
        AddPage(iReport.Print(dto, param.IP, "LandaRia", degredo, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User)), param.PrePrintConfis.Formato)
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        _pdf = PublishWithFileName(_send, param.PrePrintConfis.Formato, param.PrePrintConfis.Extensao, NomeReduzidoRelatorio)
    End Sub

End Class
