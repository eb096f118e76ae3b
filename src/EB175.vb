' Produces a comparison of planned and taught hours per module for the classes selected in the
' session, as PDF, document or Excel. Print() announces the click on the bus, requires at least
' one class and opens PrePrint. Print(conf) then runs Generate asynchronously and hands the same
' options to SendReport. Generate adds one page from the EB175 service, and SendReport publishes
' the collected pages into PDF.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico.Impressao.EB175
Imports InovarDestaques

Public Class EB175
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Variaveis de configuração"
    ''' <summary>
    ''' Passed to publishing in SendReport; set by Print(send).
    ''' </summary>
    Private _send As Boolean = True
#End Region

#Region "Variaveis de resultado"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
#End Region

#Region "Imprimir/Constructors"
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB175")
        ButtonToolTip = "Mapa comparativo de horas previstas/lecionadas por módulo"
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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Outro, NivelEnsino.Vocacional}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each reportitem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(reportitem) = False
            Next
            ' Unlike the other flags, the class and class list are requested, matching the Turmas
            ' check in Print().
            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Turmas) = True
            Return ret
        End Get
    End Property
#End Region

#Region "Impressão geral"
    Private Sub Print()
        ' Published before the selection check, so it is sent even when the warning is shown.
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        Dim mysession As SessionHelper = SessionHelper.GetFromSession
        If mysession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else

            PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
        End If
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim data = New DTOReport With {.PrePrintConfis = conf}
        Dim tarefa As ASyncTask = New ASyncTask()
        ' ASyncTask.Run is given Generate with data and SendReport with conf; SendReport publishes
        ' the pages that Generate added.
        tarefa.Run(AddressOf Generate, data, AddressOf SendReport, conf)
    End Sub

    Private Sub Generate(data As DTOReport)
        Dim impressao = New InovarServices.EnsinoBasico.Impressao.EB175()
        ' The service receives the chosen format, the short report name as Id and the keys of the
        ' classes in the DTO's session selection.
        AddPage(impressao.Listar(New InovarServices.EnsinoBasico.Impressao.EB175.Input With {.ContentType = data.PrePrintConfis.Formato,
                                                                                .Id = Me.NomeReduzidoRelatorio,
                                                                                .TurmasId = data.MySession.Report.Turmas.Keys}))

    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' Format and file details come from conf; the result replaces PDF.
        _PDF = PublishWithFileName(_send, conf, Me.NomeReduzidoRelatorio)
    End Sub

#End Region

End Class
