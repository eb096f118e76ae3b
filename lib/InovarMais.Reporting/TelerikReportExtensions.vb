Imports System.Runtime.CompilerServices
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Namespace InovarMais.Reporting

    ''' <summary>Renders a report into the bytes of a file of a given format.</summary>
    Public Module TelerikReportExtensions

        <Extension>
        Public Function ToPDF(ByVal rpt As Report) As Byte()
            ' No device settings are passed, so the renderer's defaults apply; a Nothing report
            ' gives Nothing.
            Return Render(rpt, "PDF", New Hashtable())
        End Function

        <Extension>
        Public Function ToWord2007(ByVal rpt As Report) As Byte()
            Return Render(rpt, "DOCX", New Hashtable())
        End Function

        ''' <summary>An Excel 97-2003 workbook; comRodape keeps the page header and footer in it.</summary>
        <Extension>
        Public Function ToExcel97(ByVal rpt As Report, ByVal comRodape As Boolean) As Byte()
            Dim deviceInfo As New Hashtable()
            ' One flag drives both settings, so the header and footer are kept or dropped
            ' together.
            deviceInfo("UseNativePageHeader") = comRodape
            deviceInfo("UseNativePageFooter") = comRodape
            Return Render(rpt, "XLS", deviceInfo)
        End Function

        Private Function Render(ByVal rpt As Report, ByVal format As String, ByVal deviceInfo As Hashtable) As Byte()
            If rpt Is Nothing Then Return Nothing
            ' A new processor is made for each call; the format string names the renderer, and
            ' only the rendered bytes are returned.
            Dim result As RenderingResult = New ReportProcessor().RenderReport(format, rpt, deviceInfo)
            Return result.DocumentBytes
        End Function

    End Module

End Namespace
