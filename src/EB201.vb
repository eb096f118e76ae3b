' Report button that asks through PrePrint for a vaccine and an output format, then builds the
' report on an ASyncTask and publishes it. Print passes the two options to PrePrint.Open, which
' calls StartPrinting with the choices. StartPrinting adds the caller IP and runs StartPrint and
' then FinishPrint on one shared DTOReport. StartPrint sends the school year and chosen vaccine id
' to the service, and FinishPrint stores the published bytes in _pdf for the PDF property.
Imports i9.Services.Reports

Public Class EB201
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Plain clicks publish with True; Print(send) overrides it for every later run.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB201")
        ButtonToolTip = "Alunos com registos de vacinação (por vacina)"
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
            ' No ReportDataNeeded member is marked as required.
            Return ret
        End Get
    End Property

    Private Sub Print()

        ' Plain options with no arguments, unlike the tuple form that carries a prompt.
        Dim configs = {PrePrint.Opcao.Vacinas,
                       PrePrint.Opcao.PDF_DOC_Excel}
        PrePrint.Open(AddressOf StartPrinting, configs)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        ' The IP is taken on the calling side and carried in param to StartPrint.
        Dim param As New DTOReport With {.PrePrintConfis = data, .IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)}
        Dim tarefa = New ASyncTask
        ' FinishPrint receives the same param, so format and extension match the render.
        tarefa.Run(AddressOf StartPrint, param, AddressOf FinishPrint, param)
    End Sub

    Private Sub StartPrint(param As DTOReport)
        Dim dto As New InovarServices.EnsinoBasico.Impressao.EB201.Input With {
                .AnoLetivo = param.MySession.AnoLectivo.Inteiro,
                .AnoLetivoTexto = param.MySession.AnoLectivo.Texto,
                .IdVacina = param.PrePrintConfis.IdVacina,
                .Id = Me.NomeReduzidoRelatorio,
                .ContentType = param.PrePrintConfis.Formato
        }
        Dim iReport As New InovarServices.EnsinoBasico.Impressao.EB201
        ' Combines the short name and the tooltip, separated by a space.
        Dim degredo As String = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        ' The page is added in the format chosen in the options window, together with the caller
        ' IP and the user entity from RGPD_Helper.
        AddPage(iReport.Print(dto, param.IP, "LandaRia", degredo, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User)), param.PrePrintConfis.Formato)
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' Reads _send at completion, so a Print(send) call made meanwhile changes how this run is
        ' published.
        _pdf = PublishWithFileName(_send, param.PrePrintConfis.Formato, param.PrePrintConfis.Extensao, NomeReduzidoRelatorio)
    End Sub

End Class
