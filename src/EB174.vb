Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.EB174
Imports InovarDestaques

''' <summary>
''' Teacher absence list for a date range chosen in the pre-print dialog, output as PDF, DOC or
''' Excel.
''' </summary>
Public Class EB174
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Variaveis de configuração"
    ''' <summary>
    ''' Stays True until Print(send) overwrites it, and a later dialog-driven run passes the last
    ''' value set here on to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
#End Region

#Region "Variaveis de resultado"
    ''' <summary>
    ''' Filled through its backing field _PDF by SendReport once a run completes, so it holds
    ''' whatever PublishWithFileName returned for the most recent run.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
#End Region

#Region "Imprimir/Constructors"
    Sub New()
        ' The same helper is applied again in NomeReduzidoRelatorio, that time taking this
        ' already-derived text as its second argument.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB174")
        ButtonToolTip = "Relação de faltas de docente"
        ' A click starts the flow: dialog, then background generation, then publishing.
        SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

#Region "Metados de conexao com o buttonprint"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Entry point for callers holding only the interface: it records whether to send and then
    ''' opens the same dialog a click opens.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so this report is tied to no teaching level.
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Every value of ReportDataNeeded is present and mapped to False, so the report asks for none
    ''' of the listed data.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each reportitem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(reportitem) = False
            Next
            Return ret
        End Get
    End Property
#End Region

#Region "Impressão geral"
    Private Sub Print()
        ' Announces the click on the bus with this session's id before the dialog opens.
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        ' The dialog offers a start/end date pair and PDF, DOC or Excel output, and hands the
        ' chosen settings to Print(conf).
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim data = New DTOReport With {.PrePrintConfis = conf}
        Dim tarefa As ASyncTask = New ASyncTask()
        ' Generate only adds pages; SendReport, passed as the task's completion step, publishes
        ' them in the format held in conf.
        tarefa.Run(AddressOf Generate, data, AddressOf SendReport, conf)
    End Sub

    ''' <summary>
    ''' Runs as the background part of the task; the Id given to Listar is the same short name
    ''' SendReport later uses as the file name.
    ''' </summary>
    Private Sub Generate(data As DTOReport)
        Dim impressao = New InovarServices.EnsinoBasico.Impressao.EB174()
        ' Dates, format and file id come from the dialog; the remaining arguments come from the
        ' data.MyApp configuration.
        AddPage(impressao.Listar(New InovarServices.EnsinoBasico.Impressao.EB174.Input With {.Begin = data.PrePrintConfis.DataInicio,
                                                                                .Finish = data.PrePrintConfis.DataTermo,
                                                                                .ContentType = data.PrePrintConfis.Formato,
                                                                                .Id = Me.NomeReduzidoRelatorio},
                                                                                data.MyApp.Config_profissional.AnoCurricular123,
                                                                                data.MyApp.Escola.ID,
                                                                                data.MyApp.Config_profissional.SumariosPorHoraInicioFim))

    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' _send decides what PublishWithFileName does with the pages, and its result is kept for
        ' the PDF property.
        _PDF = PublishWithFileName(_send, conf, Me.NomeReduzidoRelatorio)
    End Sub

#End Region

End Class
