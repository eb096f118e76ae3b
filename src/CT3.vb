' Produces the chart-based class characterisation report for one or more classes. Print checks
' that a class is selected and opens the pre-print dialog. The dialog's answer sets the output
' type and the professional-year flag, then queues the work on an ASyncTask. PrintMassiveData adds
' one Telerik report page per class through GeneratePorTurma, and SendReport publishes the
' collected pages under the short report name. The _app value chosen at construction decides
' whether the basic or the professional services name the class and load its settings.
Imports i9.Services.Reports
Imports InovarDal.DataStructRegular
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Caracterizacao
Imports InovarServices.GLOBAL_
Imports InovarServices.ServiceInterfaces
Imports PlanoDeTurma
Imports Telerik.Reporting

Public Class CT3
    Inherits ButtonTelerik
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            PDF = _pdf
        End Get
    End Property
    Public Sub New()
        ButtonText = "CT3"
        ButtonToolTip = "Caracterização da turma (com gráficos)"
        MyBase.SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Defaults to basic education. The overload taking an AppItem runs the parameterless
    ''' constructor first, so the button text and print action are set before _app changes.
    ''' </summary>
    Private _app As AppItem = AppItem.Ensino_Basico
    Public Sub New(app As AppItem)
        Me.New
        _app = app
    End Sub
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each r As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(r) = False
            Next

            ' Asks for both the single class and the class list, because Print(conf) uses the list
            ' when it has entries and otherwise falls back to the single class.
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Turmas) = True
            Return d
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            NomeExtensoRelatorio = Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            NomeReduzidoRelatorio = Me.ButtonText
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub
    ''' <summary>
    ''' Parameters handed to the background work. IdTurma is rewritten for each class as
    ''' PrintMassiveData walks IdsTurmas, so the same object is reused for every page.
    ''' </summary>
    Private Class MyData
        Public Property IdsTurmas As List(Of Integer)
        Public Property IdTurma As Integer
        Public Property AnoLetivo As String
    End Class
    ''' <summary>
    ''' Read from the application config in Print(conf) and used only when the class name comes from
    ''' the professional service.
    ''' </summary>
    Dim pro123 As Boolean
    Public Sub Print()

        ' A class id of 0 means no class is selected, so a warning is shown and the dialog never
        ' opens.
        If SessionHelper.GetFromSession().Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' AddressOf Print binds here to the overload taking a PrePrintDTO, the one matching the
        ' dialog callback.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC)
    End Sub
    ''' <summary>
    ''' The format chosen in the dialog. It is kept in a field because GeneratePorTurma and
    ''' SendReport run later and read it.
    ''' </summary>
    Dim _tipo As DownloadContentType

    Private Sub Print(conf As PrePrintDTO)

        Dim s As SessionHelper = SessionHelper.GetFromSession()
        pro123 = ApplicationHelper.GetFromApplication().Config_profissional.AnoCurricular123
        _tipo = conf.Formato
        Dim book As New ReportBook()

        Dim dados As New MyData With {
               .AnoLetivo = s.AnoLectivo.Texto
                }

        ' Selected classes keyed 4 and 9 produce two pages. An empty selection produces a single
        ' page for FK_Turma.
        If s.Report.Turmas.Count > 0 Then
            dados.IdsTurmas = s.Report.Turmas.Keys.ToList
        Else
            dados.IdsTurmas = New List(Of Integer)({s.Report.FK_Turma})
        End If

        ' pro123 and _tipo are assigned above before the task starts, because the delegates it
        ' runs read those fields.
        Dim task As New ASyncTask(300, "", Nothing)
        task.Run(AddressOf PrintMassiveData, dados, AddressOf SendReport)
    End Sub

    Private Sub PrintMassiveData(param As Object)
        Dim conf As MyData = CType(param, MyData)

        For Each idTurma In conf.IdsTurmas
            conf.IdTurma = idTurma
            GeneratePorTurma(conf)
        Next

    End Sub

    Private Sub GeneratePorTurma(conf As MyData)
        Dim sTurma = New InovarServices.EnsinoBasico.TurmaService()
        Dim idTurma = conf.IdTurma
        Dim nomeTurma = ""
        Dim configCaracterizacao As ConfigTurmaCaracterizacao = Nothing

        If _app = AppItem.Ensino_Basico Then
            nomeTurma = sTurma.DaNomeTurmaComAno(idTurma, "", "")
            configCaracterizacao = New DadosExtraTurmaService().Get(Of ConfigTurmaCaracterizacao)(idTurma)
        Else
            nomeTurma = New InovarProfissionalDAL.DAL.TurmaService().DaNomeDaTurma(idTurma, pro123)
            configCaracterizacao = New DadosExtraTurmaProfissionalService().Get(Of ConfigTurmaCaracterizacao)(idTurma)
        End If

        Dim bTurmaFinanciadaPoph As Boolean = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(idTurma)
        Dim ctHelper = New GraficosCaracterizacaoService(idTurma, _app, configCaracterizacao)
        ' The isolated report is labelled CT3 and built for the given school year, class name and
        ' POPH flag, then appended as one page in the chosen format.
        Dim rCt As Telerik.Reporting.Report = ctHelper.GenerateRptIsolado(conf.AnoLetivo, "CT3", nomeTurma, bTurmaFinanciadaPoph)
        AddPage(rCt, _tipo, False)

    End Sub
    Private Sub SendReport()
        ' The file name is NomeReduzidoRelatorio, which for this button is the ButtonText set to
        ' "CT3" in the constructor.
        _pdf = PublishWithFileName(_send, _tipo, "", Me.NomeReduzidoRelatorio, False)
    End Sub
End Class
