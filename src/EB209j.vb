' Produces the EB209j statistical report as a button whose click opens a pre-print dialog offering
' PDF, document or Excel output. Print(conf) records the chosen format in _tipo, gathers the
' school year and its evaluation moments into a MyData, and hands it to an ASyncTask, with
' PrintMassiveData as the work step and SendReport as the follow-up. The work step builds the
' report through the DL54 service and adds it as a page. SendReport then publishes it using the
' same _tipo and _send, and keeps the resulting bytes in _pdf for the PDF property.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports Telerik.Reporting
Imports InovarMais.Core.Shared
Imports InovarDal.IdentOrmModel

Public Class EB209j
    Inherits ButtonTelerik
    Implements IAmReportButton
    ''' <summary>
    ''' True by default, so a click sends the file; Print(send) may switch it off before the dialog
    ''' opens, and SendReport reads it later.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set from the dialog before the task starts; both AddPage and PublishWithFileName read it, so
    ''' it must be assigned first.
    ''' </summary>
    Private _tipo As [Shared].DownloadContentType
    Protected IDRelatorio As String = "EB209j"

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, IDRelatorio)
        ButtonToolTip = "Relatório estatístico DL54"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so the report asks for no extra data.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(item) = False
            Next
            Return r
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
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
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Private Sub Print(conf As PrePrintDTO)

        Dim s As SessionHelper = SessionHelper.GetFromSession
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication
        _tipo = conf.Formato


        ' The school's semester setting for this year decides how GetMomentos builds the
        ' evaluation moments.
        Dim UsaSemestres As Boolean = Vars.SingularCases.EscolaUsaSemestres(s.AnoLectivo.Inteiro)

        Dim MassiveData As New MyData
        MassiveData.AnoLetivo = s.AnoLectivo.Inteiro
        MassiveData.Momentos = GetMomentos(UsaSemestres)

        Dim t As ASyncTask = New ASyncTask(300, "", Nothing)
        t.Run(AddressOf PrintMassiveData, MassiveData, AddressOf SendReport)
    End Sub

    Private Function GetMomentos(usaSemestres As Boolean) As List(Of OrganizacaoPeriodo)

        Dim s As SessionHelperAnoLectivo = SessionHelper.GetFromSession.AnoLectivo

        ' Without semesters, the moments come from the session's three global term start and end
        ' dates.
        If Not usaSemestres Then
            Return MomentosDeAvaliacaoHelper.MomentoWithAtivo.GetMomentosFromPeriodosClassicos(s.Inicio1PGlobal, s.Fim1PGlobal, s.Inicio2PGlobal, s.Fim2PGlobal, s.Inicio3PGlobal, s.Fim3PGlobal)
        Else
            Dim disp As List(Of Organizacao) = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetDisponiveisByAnoLetivo(s.Inteiro)

            ' When no organisation is available for the year, the result is an empty list of
            ' moments rather than an error.
            If disp Is Nothing OrElse Not disp.Any Then Return New List(Of OrganizacaoPeriodo)

            ' Only the first available organisation's periods are used; ordering them by
            ' organisation, start date and then Id keeps the moment order stable.
            Dim idOrg As Integer = disp.Select(Function(x) x.Id).FirstOrDefault
            Dim p As List(Of OrganizacaoPeriodo) = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetPeriodos({idOrg}.ToList, False)
            Return p.OrderBy(Function(x) x.IdOrganizacao).ThenBy(Function(x) x.Inicio).ThenBy(Function(x) x.Id).ToList
        End If

    End Function

    Private Sub PrintMassiveData(param As Object)
        Dim Dados As MyData = param
        GenerateReport(Dados)
    End Sub

    Private Sub SendReport()
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateReport(conf As MyData)

        Dim r As Relatorios.Alunos.EB209j = New DL54.DL54_EstatisticaMedidasValidadasService(conf.AnoLetivo, conf.Momentos).GetReport(IDRelatorio)

        ' A missing report ends the work step without adding a page.
        If r Is Nothing Then Return

        ' The report is disposed once AddPage returns.
        Using r

            AddPage(r, _tipo, False)
        End Using

    End Sub
    Private Class MyData
        Public Property AnoLetivo As Integer
        Public Property Momentos As List(Of OrganizacaoPeriodo)
    End Class
End Class
