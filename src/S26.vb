' A report button for secondary education that, once clicked, asks for print options and then
' produces the S26 evaluation sheet for the class held in the session's report state. The
' constructor wires the click to the parameterless Print. Print publishes a click message and
' opens JOpcoesS26, handing it PrintReport as a callback. When the dialog calls back, the report
' is generated and published, and its bytes are kept for the PDF property. Print(send) sets the
' publish flag before going through the same dialog path.
Imports InovarDal
Imports InovarDal.IdBase
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoSecundario
Imports Telerik.Reporting

Public Class S26
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        MyBase.New()

        ' The label comes from PrintHelper using the object's string form and the "S26" code;
        ' NomeReduzidoRelatorio returns it.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S26")
        ButtonToolTip = "Pauta de avaliação - formação em contexto de trabalho (FCT)"
        ' A plain click runs the parameterless Print, so publishing uses whatever _send currently
        ' holds (True by default).
        SetActionToPrintClick(AddressOf Print)
    End Sub


#Region "IAmExcelButton2"


    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' An empty dictionary means this report asks the host for no extra data.
            Return New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EnsinoSecundario}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Private _fromMatriculas As Boolean
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds the bytes returned by the last PublishWithFileName call; it is Nothing until a report
    ''' has been generated.
    ''' </summary>
    Private _pdf As Byte()

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' The flag is set before the dialog opens because PrintReport reads it later. It stays set
        ' for later plain clicks.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub PrintReport(t As Impressao.S26.Tipo, ByVal observacao As String, ByVal tipo As DownloadContentType)
        Dim session As SessionHelper = SessionHelper.GetFromSession
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim extensao As String = ""
        ' Any format other than these three leaves the extension empty.
        If (tipo = DownloadContentType.Excel) Then extensao = ".xls"
        If (tipo = DownloadContentType.Word) Then extensao = ".doc"
        If (tipo = DownloadContentType.PDF) Then extensao = ".pdf"

        Dim r As Report = InovarServices.EnsinoSecundario.Impressao.S26.Generate(t, session.Report.FK_Turma, tipo, appHelper.Escola.TipoOrgaoGestao, appHelper.Escola.NomeOrgaoGestao, observacao)
        _pdf = PublishWithFileName(r, _send, tipo, extensao, NomeReduzidoRelatorio)
    End Sub

#End Region

    Private Sub Print()

        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim frm As New JOpcoesS26
        ' A report is produced only if the dialog invokes this delegate. Closing it without
        ' choosing generates nothing and leaves _pdf unchanged.
        frm.Opcoes = AddressOf PrintReport
        frm.ShowDialog()
    End Sub

End Class
