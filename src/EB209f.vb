' Prints the technical-pedagogical report for one or more process ids as a report button. Print()
' first checks the optional predicate, then opens the pre-print options dialog (format, font size
' and footer funding logo). The dialog calls back the private Print(conf) overload, which gathers
' the school year, school and signature into a report configuration. It then runs an asynchronous
' task that adds one page per process id and then publishes the result into PDF. PrintMany swaps
' the id list and Print(send) sets the send flag before the same sequence runs.
Imports Relatorios.Alunos
Imports Telerik.Reporting

Public Class EB209f
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IDL54ProcessoReport

    ''' <summary>
    ''' Starts as True and is replaced only by Print(send); SendReport passes it on to
    ''' PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Stays Nothing until SendReport runs after the background generation, so PDF is empty before
    ''' printing has completed.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Set from the chosen format in Print(conf) before the task starts, because both
    ''' GenerateReport and SendReport read it.
    ''' </summary>
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _idsProcessos As List(Of Integer)
    Protected TipoReport As EB209_RTP_PEI_PIT.Relatorio
    Protected IDRelatorio As String = "EB209f"

    ''' <summary>
    ''' Optional gate that receives TipoReport; when Nothing, printing always proceeds.
    ''' </summary>
    Private _shouldPrint As Func(Of EB209_RTP_PEI_PIT.Relatorio, Boolean)
    Public Sub New()
        ' Uses process id 0, which GenerateReport skips, so this instance produces pages only
        ' after PrintMany supplies real ids.
        Me.New(0, Nothing)
    End Sub

    Public Sub New(idProcesso As Integer, shouldPrint As Func(Of EB209_RTP_PEI_PIT.Relatorio, Boolean))
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, IDRelatorio)
        ButtonToolTip = "Relatório técnico-pedagógico"
        _idsProcessos = New List(Of Integer) From {idProcesso}
        _shouldPrint = shouldPrint
        TipoReport = EB209_RTP_PEI_PIT.Relatorio.ProgramaPersonalizadoParaEducacaoInclusiva_MedidasIndividuaisDeSuporte
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every value of the enum is mapped to False, so this button asks for no preloaded
            ' data.
            Dim needs = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each tmp As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(tmp) = False
            Next
            Return needs
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public Sub Print()
        If _shouldPrint Is Nothing OrElse _shouldPrint.Invoke(TipoReport) Then
            Dim op As New List(Of Tuple(Of PrePrint.Opcao, Object()))
            op.Add(Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
            op.Add(Tuple.Create(PrePrint.Opcao.FonteTamanho, New Object() {}))
            op.Add(Tuple.Create(PrePrint.Opcao.MostraLogotipoRodape, New Object() {"Mostrar logótipo de financiamento no rodapé"}))
            ' AddressOf Print resolves to the Print(conf) overload by the delegate's signature, so
            ' the dialog's choices flow into report generation.
            PrePrint.Open(AddressOf Print, op.ToArray())
        End If
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication
        _tipo = conf.Formato

        ' Looks up the signature for the pedagogical council president for the current school year
        ' and managing body; its position and name go into the report header.
        Dim assinatura = DL54.DL54_ConfigService.AssinaturasGetForReports(sh.AnoLectivo.Inteiro, ah.Escola.NomeOrgaoGestao, "O Presidente do Conselho Pedagógico")

        Dim confReport = New DL54.Reports.EB209f.MyData(TipoReport,
                                                   IDRelatorio,
                                                   sh.AnoLectivo.Inteiro,
                                                   sh.AnoLectivo.Texto,
                                                   ah.Escola.NomeOrgaoGestao,
                                                   assinatura.Cargo, assinatura.Nome,
                                                   conf.FonteTamanho,
                                                   conf.MostraLogotipoRodape)
        Dim d = New MyData With {
                .ConfReport = confReport,
                .IdsProcessos = _idsProcessos
            }
        ' PrintMassiveData runs with d as its parameter, and SendReport is passed to the same call
        ' to publish the pages that were added.
        Dim at = New ASyncTask(300, "")
        at.Run(AddressOf PrintMassiveData, d, AddressOf SendReport)
    End Sub

    Public Sub PrintMany(idsProcessos As List(Of Integer)) Implements IDL54ProcessoReport.PrintMany
        ' Replaces the whole id list; for example, {12, 0, 15} yields pages for 12 and 15 only.
        _idsProcessos = idsProcessos
        Print()
    End Sub

    Private Sub PrintMassiveData(param As Object)
        Dim d = DirectCast(param, MyData)
        For Each idProcesso In d.IdsProcessos
            GenerateReport(d, idProcesso)
        Next
    End Sub

    Private Sub SendReport()
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio)
    End Sub

    Private Sub GenerateReport(conf As MyData, idProcesso As Integer)
        ' Zero or negative ids, including the default 0, are skipped silently, as are ids for
        ' which no report is returned.
        If idProcesso > 0 Then
            Dim result = DL54.Reports.EB209f.GetReport(conf.ConfReport, idProcesso)
            If result IsNot Nothing Then
                ' The report is disposed once its page has been added, so each one lives only for
                ' its own iteration.
                Using result
                    AddPage(result, _tipo)
                End Using
            End If
        End If
    End Sub

    ''' <summary>
    ''' Bundles the configuration and ids into one object because the asynchronous task passes a
    ''' single Object parameter.
    ''' </summary>
    Private Class MyData
        Public Property ConfReport As DL54.Reports.EB209f.MyData
        Public Property IdsProcessos As List(Of Integer)
    End Class

End Class
