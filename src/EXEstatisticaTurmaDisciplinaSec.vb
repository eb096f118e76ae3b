' Exports the class and subject statistics table from the current session to Excel. It is built on
' btPrint and ToolTip1, which are declared outside this file. A click or Print runs btPrint_Click.
' There the _send flag decides between downloading "Excel.xlsx" and keeping the bytes in PDF,
' which is how a caller gets the workbook without a download.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports i9.Services.AtividadesExtra

Public Class EXEstatisticaTurmaDisciplinaSec
    Implements IAmReportButton

    ''' <summary>
    ''' True by default; Print sets it only for the span of its own call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)

            ' Each ReportDataNeeded value is False: this export asks the caller for no extra data.
            For Each meh In [Enum].GetValues(GetType(ReportDataNeeded))
                r(meh) = False
            Next

            Return r
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array, so the report is not tied to any teaching level.
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ToolTip1.GetToolTip(Me.btPrint)
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.btPrint.Text
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag is set back to True after the export, so later user clicks download.
        _send = send
        ' Clicking in code runs the same handler a user click does, with the flag just set.
        Me.btPrint.PerformClick()
        _send = True
    End Sub

    Private Sub btPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btPrint.Click
        ' The table is taken from the session report holder each time the click runs.
        Dim _filebytes As Byte() = SessionHelper.GetFromSession.Report.Reporting_DataTable_Estatistica_TurmaDisciplina.ExportToNewXLSXByteArrayExcel()

        If _send Then
            Me.SendFile(_filebytes, "Excel.xlsx", DownloadContentType.ExcelXLSX)
        Else
            ' The bytes are XLSX data, stored in PDF for the caller.
            _pdf = _filebytes
        End If

    End Sub

End Class
