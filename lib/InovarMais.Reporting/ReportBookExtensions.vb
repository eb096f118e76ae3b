Imports System.Runtime.CompilerServices
Imports InovarMais.Core.Shared
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Namespace InovarMais.Reporting

    ''' <summary>Builds a book of reports page by page and renders it as one file.</summary>
    Public Module ReportBookExtensions

        ''' <summary>Adds the report as the next part of the book.</summary>
        <Extension>
        Public Sub AddPage(ByVal book As ReportBook, ByVal rpt As Report)
            If rpt IsNot Nothing Then book.Reports.Add(rpt)
        End Sub

        ''' <summary>Adds the reports, in order, as the next parts of the book.</summary>
        <Extension>
        Public Sub AddPages(ByVal book As ReportBook, ByVal reports As IEnumerable(Of Report))
            If reports Is Nothing Then Return
            For Each rpt In reports
                AddPage(book, rpt)
            Next
        End Sub

        ''' <summary>The whole book as a file of the format: PDF, Word (docx) or Excel (xls); Nothing for other formats.</summary>
        <Extension>
        Public Function Export(ByVal book As ReportBook, ByVal format As DownloadContentType) As Byte()
            Dim renderFormat As String
            Select Case format
                Case DownloadContentType.PDF : renderFormat = "PDF"
                Case DownloadContentType.Word, DownloadContentType.Docx : renderFormat = "DOCX"
                Case DownloadContentType.Excel : renderFormat = "XLS"
                Case DownloadContentType.xlsx : renderFormat = "XLSX"
                Case Else : Return Nothing
            End Select
            Return New ReportProcessor().RenderReport(renderFormat, book, New Hashtable()).DocumentBytes
        End Function

    End Module

End Namespace
