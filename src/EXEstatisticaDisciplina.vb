' Turns the subject statistics table from the session report into an XLSX byte array when the
' control's print button is clicked. A field set before the click decides whether the bytes are
' downloaded or stored for the PDF property. Print uses this to reuse the click handler for
' callers that want the bytes rather than a download. The report's long and short names come from
' the button's tooltip and text.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class EXEstatisticaDisciplina
    Inherits UserControlBase
    Implements IAmReportButton

#Region "Interfaces"
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so the caller prepares no extra data.
    ''' </summary>
    ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, System.Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(value) = False

            Next
            Return toReturn
        End Get
    End Property

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ToolTip1.GetToolTip(btPrint)
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return btPrint.Text
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Setting False here makes the click handler store the workbook rather than send it.
        _send = send
        ' This runs the same handler as a user click; the flag is set back to True afterwards.
        btPrint.PerformClick()
        _send = True
    End Sub

    ''' <summary>
    ''' Initially True, so a direct user click downloads.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Nothing until a storing run. It then keeps the latest XLSX bytes.
    ''' </summary>
    Private _pdf As Byte()

#End Region

    Private Sub btPrint_Click(sender As System.Object, e As System.EventArgs) Handles btPrint.Click
        Dim ExcelByteArray As Byte()

        'Turmas.
        ExcelByteArray = SessionHelper.GetFromSession().Report.Reporting_DataTable_Estatistica_Disciplinas().ExportToNewXLSXByteArrayExcel(False, "")

        '2. Do Something with the array!
        If _send Then
            ' The file name is fixed as Excel.xlsx, with no date.
            SendFile(ExcelByteArray, "Excel.xlsx", DownloadContentType.Excel)
        Else
            _pdf = ExcelByteArray
        End If
    End Sub
End Class
