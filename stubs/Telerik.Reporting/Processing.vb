' Stand-in for the Telerik Reporting processing engine: ReportProcessor renders a report, a book
' or a report source by writing the content it holds into a file of the asked format.
Namespace Telerik.Reporting.Processing

    Public Class RenderingResult
        Public Sub New(documentBytes As Byte(), documentName As String, extension As String, mimeType As String)
            Me.DocumentBytes = documentBytes
            Me.DocumentName = documentName
            Me.Extension = extension
            Me.MimeType = mimeType
            Me.Errors = New Exception() {}
        End Sub

        Public ReadOnly Property DocumentBytes As Byte()
        Public ReadOnly Property DocumentName As String
        Public ReadOnly Property Extension As String
        Public ReadOnly Property MimeType As String
        Public ReadOnly Property Errors As Exception()
        Public ReadOnly Property Encoding As System.Text.Encoding = System.Text.Encoding.UTF8

        Public ReadOnly Property HasErrors As Boolean
            Get
                Return Errors IsNot Nothing AndAlso Errors.Length > 0
            End Get
        End Property
    End Class

    Public Class ReportProcessor
        ''' <summary>
        ''' Both overloads ignore deviceInfo in this stub, while Telerik passes it to the rendering
        ''' extension as that format's options.
        ''' </summary>
        Public Function RenderReport(format As String, reportSource As ReportSource, deviceInfo As Hashtable) As RenderingResult
            Dim doc = ReportContent.FromSource(reportSource)
            Return Render(format, doc)
        End Function

        Public Function RenderReport(format As String, report As IReportDocument, deviceInfo As Hashtable) As RenderingResult
            Dim doc = ReportContent.FromDocument(report, Nothing)
            Return Render(format, doc)
        End Function

        Private Shared Function Render(format As String, doc As ReportContent) As RenderingResult
            Dim bytes = DocumentWriter.Write(format, doc.Lines, doc.Landscape)
            Dim name = If(String.IsNullOrEmpty(doc.Title), "Report", doc.Title)
            Return New RenderingResult(bytes, name, DocumentWriter.ExtensionOf(format), DocumentWriter.MimeTypeOf(format))
        End Function
    End Class

End Namespace
