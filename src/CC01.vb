' Provides a report button that builds a table-based student report from the active students
' service and publishes it in the format the user picks. A click, or an external call to
' Print(send), opens the pre-print dialog offering PDF, DOC and Excel. Its callback stores the
' chosen format and extension and reads the application config and the session school year. It
' then starts an asynchronous task that runs GenerateReport first and DoFinalWork after it. Those
' steps rely on that stored state, and the published bytes end up in _pdf, exposed through the PDF
' property.
Imports InovarMais.Core.Extensions.Collections
Imports InovarMais.Core.Shared
Imports InovarServices
Imports Relatorios.Alunos

Public Class CC01
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes; only Print(send) can change it before
    ''' the dialog opens.
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _pdf As Byte()
    Private _tipo As DownloadContentType
    Private _extensao As String
    Private appl As ApplicationHelperConfigs
    Private anoLetivo As SessionHelperAnoLectivo

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "CC01")
        ButtonToolTip = "Lista de alunos com documento de identificação caducado/a caducar"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array means the report is not bound to any education level.
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every member of ReportDataNeeded is mapped to False, so the report asks the caller
            ' to preload no data.
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(value) = False
            Next

            Return needed
        End Get
    End Property
    Private Sub Print()
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub
    Private Sub Print(data As PrePrintDTO)
        _tipo = data.Formato
        _extensao = data.Extensao

        ' Config and school year are captured here, on the calling side, because GenerateReport
        ' reads them from these fields once the task runs.
        appl = ApplicationHelper.GetFromApplication.Config
        anoLetivo = SessionHelper.GetFromSession.AnoLectivo

        ' GenerateReport must finish before DoFinalWork, since publishing needs the page added by
        ' AddPage.
        Dim async As New ASyncTask(300, "", Nothing)
        async.Run(AddressOf GenerateReport, AddressOf DoFinalWork)
    End Sub
    Private Sub DoFinalWork()
        ' Overwrites _pdf on each run with the output of the latest published report.
        _pdf = Publish(_send, _tipo, _extensao, "", False)
    End Sub
    Private Sub GenerateReport()
        Dim report As Relatorios.Alunos.CC01
        Dim table = InovarServices.EnsinoBasico.AlunosAtivosService.DaAlunosAtivosCC(appl.TemProfissional, appl.TemRecorrente, anoLetivo.Inteiro).ToDataTable

        report = New Relatorios.Alunos.CC01(New Relatorios.Alunos.CC01.Construtor With {.IDRelatorio = NomeReduzidoRelatorio, .AnoLetivo = anoLetivo.Texto})
        report.AddSource(table)

        AddPage(report, _tipo, False)
    End Sub
End Class
