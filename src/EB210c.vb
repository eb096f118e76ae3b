' Adds a report button for hours taught per teacher. A click opens the pre-print options dialog,
' and the settings confirmed there come back to the private Print overload, which resolves the
' teacher ids and runs generation on an ASyncTask. GeraReport adds each report returned by the
' EB210 service as a page in the chosen format. SendReport then publishes the accumulated pages
' and keeps the bytes in _pdf. _tipo is written before the task starts because both async steps
' read it, and _send, set through Print(send), is passed on to PublishWithFileName.
Imports Telerik.Reporting
Imports InovarServices.GLOBAL_
Imports InovarMais.Core.Extensions.Streams
Imports InovarServices
Imports InovarMais.Core.Extensions.Collections.Lists
Imports InovarMais.Core.Extensions.Collections.Dictionaries
Imports InovarMais.Core.Shared

Public Class EB210c
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Keeps whatever value Print(send) last set; the plain click path never resets it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _tipo As DownloadContentType
    Private _fromMenuGestao As Boolean = False
    ''' <summary>
    ''' When False, the teacher comes from the session selection instead of a multiple-choice picker
    ''' in the options dialog.
    ''' </summary>
    Private _multiplosDocentes As Boolean = True

    Public Sub New(ByVal fromMenuGestao As Boolean, Optional multiplosDocentes As Boolean = True)
        MyBase.New()
        _fromMenuGestao = fromMenuGestao
        _multiplosDocentes = multiplosDocentes
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB210c")
        Me.ButtonToolTip = "Horas lecionadas por docente"
        ' Routes the button click to the parameterless Print, which only opens the options dialog.
        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Implementações relatórios para portal da transparência"


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded member gets a key, and all of them are False.
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each o As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(o) = False
            Next
            Return dict
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#End Region

#Region "Imprimir"

    Public Sub Print()

        ' Options always offered, each with no extra arguments: date range, supports and
        ' positions, UFCD, and output format.
        Dim tuples As Tuple(Of PrePrint.Opcao, Object())() = {
    Tuple.Create(PrePrint.Opcao.DataInicio_DataTermo, New Object() {}),
    Tuple.Create(PrePrint.Opcao.ComApoiosECargos, New Object() {}),
    Tuple.Create(PrePrint.Opcao.ComUFCD, New Object() {}),
    Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {})}

        If Not _multiplosDocentes Then
            PrePrint.Open(AddressOf Print, tuples)
        Else
            ' The teacher picker is put first, loading all teachers and receiving _fromMenuGestao.
            PrePrint.Open(AddressOf Print, ({Tuple.Create(PrePrint.Opcao.DocentesEscolhaMultipla, New Object() {PreImpressao_DocentesEscolhaMultipla.TipoCarregamento.Todos, _fromMenuGestao})}.Concat(tuples)).ToArray())
        End If

    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim selected = SessionHelper.GetFromSession()
        Dim config = ApplicationHelper.GetFromApplication()

        ' Stored before the async task because GeraReport and SendReport both read _tipo.
        _tipo = conf.Formato

        Dim lstIdProfessores As List(Of Integer) = New List(Of Integer)

        If Not _multiplosDocentes Then
            ' A single-teacher report needs FK_Professor set in the session; 0 means none was
            ' chosen, so a warning is shown and nothing is generated.
            If selected.Report.FK_Professor = 0 Then MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente) : Exit Sub
            lstIdProfessores = {selected.Report.FK_Professor}.ToList()
        Else
            ' Only the keys of conf.Docentes, the chosen teacher ids, are used.
            lstIdProfessores = conf.Docentes.Keys.ToList()
        End If

        Dim ckt As ASyncTask = New ASyncTask(300, "", Nothing)
        ' GeraReport runs first and SendReport is passed as the follow-up; ComApoiosECargos feeds
        ' incluirActividadesNaoLectivas and ComUFCD feeds MostraModulos.
        ckt.Run(Sub() GeraReport(lstIdProfessores, selected.AnoLectivo.Inteiro, config.Escola.ID, config.Config_profissional.AnoCurricular123, conf.ComApoiosECargos, conf.ComUFCD, conf.DataInicio, conf.DataTermo), AddressOf SendReport)
    End Sub

    Private Sub GeraReport(idsProfessores As List(Of Integer), anoLectivo As Integer, idEscola As Integer, AnoCurricular123 As Boolean, incluirActividadesNaoLectivas As Boolean, MostraModulos As Boolean, DataInicio As Date, DataFim As Date)
        Dim rp = New InovarServices.EnsinoBasico.Impressao.EB210().Imprime_HorasLecionadas(idsProfessores, anoLectivo, idEscola, AnoCurricular123, incluirActividadesNaoLectivas, MostraModulos, DataInicio, DataFim)
        ' A Nothing result adds no pages.
        If rp IsNot Nothing Then
            For Each r In rp.Reports
                AddPage(r, _tipo, False)
            Next
        End If

    End Sub

    Private Sub SendReport()
        ' The result is kept in _pdf so the PDF property can return it after a Print(send) call.
        _pdf = PublishWithFileName(_send, _tipo, "", Me.NomeReduzidoRelatorio, False)
    End Sub

#End Region

End Class
