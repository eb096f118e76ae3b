' Exports a report table held in the session to an XLSX byte array when its print button is
' clicked. The result is either sent to the browser as a download or kept for a caller to read.
' Print runs that same click handler with a flag, so the _send value set there decides the
' outcome, and PDF returns the kept bytes afterwards.
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared

Public Class EXCQAP4
    Inherits UserControlBase
    Implements IAmReportButton

#Region "Interfaces"
    ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Maps every ReportDataNeeded value to False, so this export asks for no extra data before it
    ''' runs.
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
        ' Set back to True afterwards, so later user clicks download.
        _send = send
        btPrint.PerformClick()
        _send = True
    End Sub

    ''' <summary>
    ''' Starts as True so that a plain button click downloads the file. Print sets it to False to
    ''' keep the bytes instead.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until a run with send False, and then holds XLSX bytes rather than a PDF.
    ''' </summary>
    Private _pdf As Byte()

#End Region

    Private Sub btPrint_Click(sender As System.Object, e As System.EventArgs) Handles btPrint.Click
        Dim ExcelByteArray As Byte()

        'Turmas.
        ExcelByteArray = SessionHelper.GetFromSession().Report.Reporting_DataTable_Mapa_CQAP4.ExportToNewXLSXByteArrayExcel(False, "")

        '2. Do Something with the array!
        If _send Then
            ' The date in the file name comes from the To_ddmmyyyy_ZeroPadded extension, so
            ' exports made on different days get different names.
            SendFile(ExcelByteArray, "MAPACQAP4(" & Now.To_ddmmyyyy_ZeroPadded & ").xlsx", DownloadContentType.Excel)
        Else
            _pdf = ExcelByteArray
        End If
    End Sub
End Class
