' Exports a data table to an Excel workbook and either sends it to the user as a download or keeps
' the bytes for the caller. The table comes from the function passed to the constructor and is
' fetched on every click. Print runs the same handler from code, with _send choosing the route. If
' no function was given, a click does nothing.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class EXQTR4
    Inherits UserControlBase
    Implements IAmReportButton

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Each read builds a new dictionary that maps every ReportDataNeeded value to False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                result(value) = False
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ToolTip1.GetToolTip(btPrint)
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return btPrint.Text
        End Get
    End Property

    Sub New(getDadosAction As Func(Of DataTable))

        ' This call is required by the WebGUI Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._getDadosAction = getDadosAction

    End Sub

    ''' <summary>
    ''' True for plain user clicks. Print sets it for its own click and then restores it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _getDadosAction As Func(Of DataTable)
    ''' <summary>
    ''' The handler reads _send during the click, so the flag is set before PerformClick. Finally
    ''' restores True even if the export throws.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Try
            Me.btPrint.PerformClick()
        Finally
            Me._send = True
        End Try
    End Sub

    Private Sub btPrint_Click(sender As System.Object, e As System.EventArgs) Handles btPrint.Click
        ' With no data function the click does nothing: nothing is downloaded, and _pdf keeps
        ' whatever an earlier Print(False) stored.
        If _getDadosAction IsNot Nothing Then
            Dim table = Me._getDadosAction.Invoke
            Dim data = table.ExportToNewXLSXByteArrayExcel(False, "")
            ' When the flag is False, the workbook bytes are stored for the PDF property and no
            ' download is sent.
            If Me._send Then
                SendFile(data, "MAPAQTR4(" & Now.To_ddmmyyyy_ZeroPadded & ").xlsx", DownloadContentType.OpenDirect)
            Else
                Me._pdf = data
            End If
        End If
    End Sub

End Class
