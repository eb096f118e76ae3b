Imports Telerik.Reporting

''' <summary>
''' Service distribution report for the teachers picked in the options dialog, which loads all
''' teachers.
''' </summary>
Public Class EB210
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Print(send) overwrites this flag, but a button click calls the parameterless Print, which
    ''' keeps the last stored value, so a click after Print(False) also publishes with False.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds whatever the last SendReport returned, and stays Nothing until a report has been
    ''' published.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private _pdf As Byte()
    ''' <summary>
    ''' The output format chosen in the dialog; AddPage and PublishWithFileName both receive it, so
    ''' pages and the published file use the same format.
    ''' </summary>
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    ''' <summary>
    ''' Passed unchanged to the teacher picker, together with the option to load all teachers.
    ''' </summary>
    Dim _fromMenuGestao As Boolean = False

    Public Sub New(fromMenuGestao As Boolean)
        _fromMenuGestao = fromMenuGestao
        ' NomeReduzidoRelatorio returns this text, so it is also the name handed to
        ' PublishWithFileName.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB210")
        ButtonToolTip = "Distribuição de serviço"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Builds a new dictionary on each read, with every ReportDataNeeded value mapped to False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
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

    ''' <summary>
    ''' Only stores the flag and opens the options dialog; _pdf is assigned later, in SendReport.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public Sub Print()
        ' The dialog's answers come back as a PrePrintDTO to the private Print overload; the
        ' Formato, Docentes, ComApoiosECargos and ComUFCD it reads there come from the four
        ' options requested here.
        PrePrint.Open(AddressOf Print,
                      Tuple.Create(PrePrint.Opcao.DocentesEscolhaMultipla, New Object() {PreImpressao_DocentesEscolhaMultipla.TipoCarregamento.Todos, _fromMenuGestao}),
                      Tuple.Create(PrePrint.Opcao.ComApoiosECargos, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.ComUFCD, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})
                      )
    End Sub
    ''' <summary>
    ''' The session and application helpers are fetched here, before the task starts; the lambda
    ''' captures the helper objects, not the values they hold.
    ''' </summary>
    Private Sub Print(conf As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication
        ' Stored in a field because GeraReport and SendReport read it later, inside the async
        ' task.
        _tipo = conf.Formato
        Dim at As New ASyncTask(300, "")
        ' The lambda reads sh, ah and conf only when the task runs it, not when it is created.
        ' Teacher ids are the keys of conf.Docentes, so there are no duplicates.
        at.Run(Sub() GeraReport(conf.Docentes.Keys.ToList,
                                sh.AnoLectivo.Inteiro,
                                ah.Escola.ID,
                                ah.Config_profissional.AnoCurricular123,
                                conf.ComApoiosECargos,
                                conf.ComUFCD), AddressOf SendReport)
    End Sub
    ''' <summary>
    ''' The names differ from the dialog's: incluirActividadesNaoLectivas receives ComApoiosECargos
    ''' and MostraModulos receives ComUFCD.
    ''' </summary>
    Private Sub GeraReport(idsProfessores As List(Of Integer),
                           anoLectivo As Integer,
                           idEscola As Integer,
                           AnoCurricular123 As Boolean,
                           incluirActividadesNaoLectivas As Boolean,
                           MostraModulos As Boolean)
        ' Each report in rr.Reports becomes a page, in the order the collection gives them.
        Dim rr = New InovarServices.EnsinoBasico.Impressao.EB210().Imprime(idsProfessores, anoLectivo, idEscola, AnoCurricular123, incluirActividadesNaoLectivas, MostraModulos)
        ' A Nothing result adds no pages, but SendReport still publishes.
        If rr IsNot Nothing Then
            For Each item In rr.Reports
                AddPage(item, _tipo)
            Next
        End If
    End Sub

    Private Sub SendReport()
        ' Runs as the task's completion callback, after GeraReport has added its pages; the
        ' published result replaces any earlier _pdf.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio)
    End Sub
End Class

''' <summary>
''' Single-teacher variant of EB210. It has no teacher picker, and it uses the "EB210" code, so both
''' buttons show the same name.
''' </summary>
Public Class EB210b
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Same rule as in EB210: a click reuses the value stored by the last Print(send) call.
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private _pdf As Byte()
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    ''' <summary>
    ''' This id is passed unchanged to Imprime, including the default 0.
    ''' </summary>
    Private _FKProfessor As Integer = 0

    ''' <summary>
    ''' The teacher id is fixed per button instance and cannot be changed after construction.
    ''' </summary>
    Public Sub New(FKProfessor As Integer)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB210")
        ButtonToolTip = "Distribuição de serviço"
        _FKProfessor = FKProfessor

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Like EB210, reports no data needs: every value maps to False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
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
    ''' <summary>
    ''' Same dialog as EB210 minus the teacher picker, so conf.Docentes is not read by this variant.
    ''' </summary>
    Public Sub Print()
        PrePrint.Open(AddressOf Print,
                      Tuple.Create(PrePrint.Opcao.ComApoiosECargos, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.ComUFCD, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})
                      )
    End Sub
    ''' <summary>
    ''' Apart from the teacher list, the flow matches EB210: the format is stored, then generation
    ''' and publishing run through the task.
    ''' </summary>
    Private Sub Print(conf As PrePrintDTO)
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication
        _tipo = conf.Formato
        Dim at As New ASyncTask(300, "")
        ' A one-item list, so the same Imprime call serves both this variant and EB210.
        at.Run(Sub() GeraReport(New List(Of Integer) From {_FKProfessor},
                                sh.AnoLectivo.Inteiro,
                                ah.Escola.ID,
                                ah.Config_profissional.AnoCurricular123,
                                conf.ComApoiosECargos,
                                conf.ComUFCD), AddressOf SendReport)
    End Sub
    Private Sub GeraReport(idsProfessores As List(Of Integer),
                           anoLectivo As Integer,
                           idEscola As Integer,
                           AnoCurricular123 As Boolean,
                           incluirActividadesNaoLectivas As Boolean,
                           MostraModulos As Boolean)
        ' Every id in the list goes to Imprime, so here the report covers only _FKProfessor.
        Dim rr = New InovarServices.EnsinoBasico.Impressao.EB210().Imprime(idsProfessores, anoLectivo, idEscola, AnoCurricular123, incluirActividadesNaoLectivas, MostraModulos)
        If rr IsNot Nothing Then
            For Each item In rr.Reports
                AddPage(item, _tipo)
            Next
        End If
    End Sub

    Private Sub SendReport()
        ' Returns under the same name as EB210, because both constructors build ButtonText from
        ' the "EB210" code.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio)
    End Sub
End Class
