' Produces Excel bytes from the session report's CQAP3 data table whenever btPrint is clicked. A
' direct click downloads the workbook, whose MAPACQAP3 name ends with the current date.
' Print(False) keeps the bytes in _pdf, where PDF returns them; nothing sets _pdf until that
' happens.
Imports InovarMais.Core.Extensions

Public Class EXCQAP3 : Inherits InovarMais.Core.Web.UserControlBase : Implements IAmReportButton

    ''' <summary>
    ''' Chooses between download and storage in btPrint_Click; it is False only during a
    ''' Print(False) call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)
            ' Lists all ReportDataNeeded values, each mapped to False, so the result has one key
            ' per enum member.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                ret.Item(CType(item, ReportDataNeeded)) = False
            Next
            Return ret
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ToolTip1.GetToolTip([btPrint])
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return btPrint.Text
        End Get
    End Property

    ''' <summary>
    ''' The flag must be set before PerformClick because the click handler reads it; it is set back
    ''' to True afterwards for later direct clicks.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint.PerformClick()
        _send = True
    End Sub

    Private Sub btPrint_Click(sender As Object, e As EventArgs) Handles btPrint.Click
        ' The export runs first, and the flag then decides only where the bytes go.
        Dim b = SessionHelper.GetFromSession.Report.Reporting_DataTable_Mapa_CQAP3.ExportToNewXLSXByteArrayExcel(False, "")
        ' Sending leaves _pdf unchanged, so it may still hold the bytes of an earlier
        ' Print(False).
        If _send Then
            SendFile(b, "MAPACQAP3(" & Now.To_ddmmyyyy_ZeroPadded & ").xlsx", InovarMais.Core.Shared.DownloadContentType.xlsx)
        Else
            _pdf = b
        End If
    End Sub


End Class
