' Report button that exports asynchronous and synchronous session data to Excel for a date range.
' It works either for the class held in the session report or, when opened from the management
' menu, for several chosen classes bundled into one zip. The button click and Print(send) both
' reach the parameterless Print. That method opens PrePrint with the options for the mode and
' hands it the callback that builds the files.
Imports System.IO
Imports i9.ExcelManager

Public Class EB217
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Properties"
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set once by the constructor; it picks between the multi-class zip flow and the single-class
    ''' flow in Print.
    ''' </summary>
    Private gestao As Boolean
#End Region

#Region "Constructor"
    Public Sub New(fromMenuGestao As Boolean)
        gestao = fromMenuGestao
        ' The button text is the report code passed through the certification helper;
        ' NomeReduzidoRelatorio applies the same helper again to this text.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB217")
        Me.ButtonToolTip = "Análise das sessões assíncronas e síncronas (volume lecionado e assiduidade)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            ' Only the multi-class Print(conf) assigns this, so it stays Nothing after a
            ' single-class export.
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' No teaching levels are declared, so the report is not tied to any level.
            Return {}
        End Get

    End Property
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value is mapped to False, so this report asks for no
            ' preloaded data.
            For Each value As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(value) = False
            Next

            Return ret
        End Get
    End Property

#Region "Print Action"

    Private Sub Print()
        ' In management mode the user picks a date range and classes, and the callback is
        ' Print(conf); otherwise only the date range is asked and PrintSingle runs.
        If gestao Then
            Dim Opcoes = {Tuple.Create(PrePrint.Opcao.DataInicio_DataTermo, New Object() {}), Tuple.Create(PrePrint.Opcao.EscolheTurmas, New Object() {})}.ToList()
            PrePrint.Open(AddressOf Print, Opcoes.ToArray())
        Else
            Dim Opcoes = {Tuple.Create(PrePrint.Opcao.DataInicio_DataTermo, New Object() {})}.ToList()
            PrePrint.Open(AddressOf PrintSingle, Opcoes.ToArray())
        End If

    End Sub
    Private Sub PrintSingle(conf As PrePrintDTO)
        Dim _Session = SessionHelper.GetFromSession

        ' The class and application come from the report data already stored in the session, not
        ' from PrePrint.
        Using document = InovarServices.GLOBAL_.ExportacaoExcelAssincrono.GetExcel(_Session.Report.Assinc_Fk_Turma, _Session.Report.Assinc_App, conf.DataInicio, conf.DataTermo)
            ' The file name is built from the class name with " ano" removed, and the workbook is
            ' sent straight back as an Excel download.
            SendFile(document.AsByteArray, "AulasAssincronas " + _Session.Report.Assinc_Nome_Turma.Replace(" ano", "") + ".xlsx", InovarMais.Core.[Shared].DownloadContentType.Excel)
        End Using

    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim Lista_Files As New List(Of MemoryStream)
        Dim Lista_FilesNames As New List(Of String)

        ' Streams and names are kept in two lists filled in the same order, so index n of one
        ' matches index n of the other.
        For Each Item In conf.TurmasEscolhidas
            Using document = InovarServices.GLOBAL_.ExportacaoExcelAssincrono.GetExcel(Item.PK_Turma, Item.AppItem_, conf.DataInicio, conf.DataTermo)
                Lista_Files.Add(document.AsStream())
            End Using
            Lista_FilesNames.Add("AulasAssincronas " & Item.NomeTurmaComNomeAnoEscolar + ".xlsx")
        Next

        ' The zip pairs each stream with the name at the same position and is kept in _pdf, so the
        ' PDF property returns it.
        _pdf = Zip.CompressStreamsToByteArray(Lista_Files, Lista_FilesNames)

        Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "EB217", ".zip", InovarMais.Core.[Shared].DownloadContentType.Pdf))

    End Sub

#End Region

End Class
