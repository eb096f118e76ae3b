' Stand-in support for the report engines (Telerik Reporting and, through it, Crystal Reports):
' writes report content as PDF (PDFsharp), Word (docx, rtf) or Excel (xlsx, SpreadsheetML xls).
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf

Namespace Telerik.Reporting.Processing

    Public NotInheritable Class DocumentWriter

        Private Sub New()
        End Sub

        ''' <summary>Writes the lines (cells; Nothing = new page) in the format: PDF, DOCX, RTF/DOC, XLSX, XLS, CSV.</summary>
        Public Shared Function Write(format As String, lines As IList(Of String()), Optional landscape As Boolean = False) As Byte()
            Select Case NormalFormat(format)
                Case "PDF" : Return WritePdf(lines, landscape)
                Case "DOCX" : Return WriteDocx(lines)
                Case "RTF" : Return WriteRtf(lines)
                Case "XLSX" : Return WriteXlsx(lines)
                Case "XLS" : Return WriteSpreadsheetMl(lines)
                Case "CSV" : Return WriteCsv(lines)
                Case Else : Throw New ArgumentException("Unsupported export format: " & format, NameOf(format))
            End Select
        End Function

        Private Shared Function NormalFormat(format As String) As String
            Dim f = If(format, "").Trim().TrimStart("."c).ToUpperInvariant()
            If f = "DOC" Then Return "RTF"
            Return f
        End Function

        Public Shared Function ExtensionOf(format As String) As String
            Select Case NormalFormat(format)
                Case "RTF" : Return If(If(format, "").Trim().TrimStart("."c).ToUpperInvariant() = "DOC", "doc", "rtf")
                Case Else : Return NormalFormat(format).ToLowerInvariant()
            End Select
        End Function

        Public Shared Function MimeTypeOf(format As String) As String
            Select Case NormalFormat(format)
                Case "PDF" : Return "application/pdf"
                Case "DOCX" : Return "application/vnd.openxmlformats-officedocument.wordprocessingml.document"
                Case "RTF" : Return "application/msword"
                Case "XLSX" : Return "application/vnd.openxmlformats-officedocument.spreadsheetml.sheet"
                Case "XLS" : Return "application/vnd.ms-excel"
                Case "CSV" : Return "text/csv"
                Case Else : Return "application/octet-stream"
            End Select
        End Function

        Private Shared Function LineText(cells As String()) As String
            Return String.Join("   ", cells.Select(Function(c) If(c, "").Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ")))
        End Function

        ' ---- PDF ----

        Private Shared ReadOnly FontLock As New Object()
        Private Const FontFamily As String = "DejaVu Sans"

        Private Class DejaVuFontResolver
            Implements IFontResolver

            Private Const Folder As String = "/usr/share/fonts/truetype/dejavu/"

            Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo(If(isBold, "DejaVuSans-Bold", "DejaVuSans"))
            End Function

            Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
                Dim path = Folder & faceName & ".ttf"
                If Not File.Exists(path) Then path = Folder & "DejaVuSans.ttf"
                Return File.ReadAllBytes(path)
            End Function
        End Class

        ''' <summary>PDFsharp finds no fonts of its own under Mono: it reads the DejaVu files (the start calls it too).</summary>
        Public Shared Sub EnsureFontResolver()
            SyncLock FontLock
                If GlobalFontSettings.FontResolver Is Nothing Then
                    GlobalFontSettings.FontResolver = New DejaVuFontResolver()
                End If
            End SyncLock
        End Sub

        Private Shared Function WritePdf(lines As IList(Of String()), landscape As Boolean) As Byte()
            EnsureFontResolver()
            Dim options As New XPdfFontOptions(PdfFontEncoding.Unicode)
            Dim font As New XFont(FontFamily, 9, XFontStyle.Regular, options)
            Dim titleFont As New XFont(FontFamily, 14, XFontStyle.Bold, options)
            Const margin As Double = 40

            Using doc As New PdfDocument()
                Dim page As PdfPage = Nothing
                Dim gfx As XGraphics = Nothing
                Dim y As Double = 0
                Dim width As Double = 0

                Dim newPage = Sub()
                                  If gfx IsNot Nothing Then gfx.Dispose()
                                  page = doc.AddPage()
                                  page.Size = PdfSharp.PageSize.A4
                                  If landscape Then page.Orientation = PdfSharp.PageOrientation.Landscape
                                  gfx = XGraphics.FromPdfPage(page)
                                  y = margin
                                  width = page.Width.Point - 2 * margin
                              End Sub
                newPage()

                Dim first = True
                For Each cells In lines
                    If cells Is Nothing Then
                        If y > margin Then newPage()
                        Continue For
                    End If
                    Dim f = If(first, titleFont, font)
                    first = False
                    Dim lineHeight = f.GetHeight() * 1.15
                    For Each part In Wrap(gfx, LineText(cells), f, width)
                        If y + lineHeight > page.Height.Point - margin Then newPage()
                        gfx.DrawString(part, f, XBrushes.Black, New XRect(margin, y, width, lineHeight), XStringFormats.TopLeft)
                        y += lineHeight
                    Next
                Next
                If gfx IsNot Nothing Then gfx.Dispose()

                Using ms As New MemoryStream()
                    doc.Save(ms, False)
                    Return ms.ToArray()
                End Using
            End Using
        End Function

        ''' <summary>Splits a text into pieces that fit the width, at spaces where it can.</summary>
        Private Shared Function Wrap(gfx As XGraphics, text As String, font As XFont, width As Double) As List(Of String)
            Dim result As New List(Of String)
            If text.Length = 0 Then
                result.Add("")
                Return result
            End If
            Dim rest = text
            While rest.Length > 0
                If gfx.MeasureString(rest, font).Width <= width Then
                    result.Add(rest)
                    Exit While
                End If
                ' Longest prefix that fits.
                Dim lo = 1, hi = rest.Length
                While lo < hi
                    Dim mid = (lo + hi + 1) \ 2
                    If gfx.MeasureString(rest.Substring(0, mid), font).Width <= width Then lo = mid Else hi = mid - 1
                End While
                Dim cut = lo
                Dim space = rest.LastIndexOf(" "c, Math.Min(cut, rest.Length - 1))
                If space > 0 AndAlso space >= cut \ 2 Then cut = space
                result.Add(rest.Substring(0, cut).TrimEnd())
                rest = rest.Substring(cut).TrimStart()
            End While
            Return result
        End Function

        ' ---- Word ----

        Private Shared Function Xml(text As String) As String
            Dim sb As New StringBuilder()
            For Each ch In If(text, "")
                If ch = ChrW(9) OrElse ch = ChrW(10) OrElse ch = ChrW(13) OrElse AscW(ch) >= 32 Then sb.Append(ch)
            Next
            Return System.Security.SecurityElement.Escape(sb.ToString())
        End Function

        Private Shared Sub AddEntry(zip As ZipArchive, name As String, content As String)
            Dim entry = zip.CreateEntry(name, CompressionLevel.Optimal)
            Using w As New StreamWriter(entry.Open(), New UTF8Encoding(False))
                w.Write(content)
            End Using
        End Sub

        Private Const XmlHead As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?>"

        Private Shared Function WriteDocx(lines As IList(Of String())) As Byte()
            Dim body As New StringBuilder()
            Dim first = True
            Dim pageBreak = False
            For Each cells In lines
                If cells Is Nothing Then
                    pageBreak = True
                    Continue For
                End If
                body.Append("<w:p>")
                If pageBreak Then body.Append("<w:r><w:br w:type=""page""/></w:r>")
                pageBreak = False
                For i = 0 To cells.Length - 1
                    body.Append("<w:r>")
                    If first Then body.Append("<w:rPr><w:b/><w:sz w:val=""28""/></w:rPr>")
                    If i > 0 Then body.Append("<w:tab/>")
                    body.Append("<w:t xml:space=""preserve"">").Append(Xml(cells(i))).Append("</w:t></w:r>")
                Next
                body.Append("</w:p>")
                first = False
            Next

            Using ms As New MemoryStream()
                Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                    AddEntry(zip, "[Content_Types].xml", XmlHead &
                        "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types"">" &
                        "<Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/>" &
                        "<Default Extension=""xml"" ContentType=""application/xml""/>" &
                        "<Override PartName=""/word/document.xml"" ContentType=""application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml""/>" &
                        "</Types>")
                    AddEntry(zip, "_rels/.rels", XmlHead &
                        "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                        "<Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""word/document.xml""/>" &
                        "</Relationships>")
                    AddEntry(zip, "word/document.xml", XmlHead &
                        "<w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body>" &
                        body.ToString() &
                        "<w:sectPr><w:pgSz w:w=""11906"" w:h=""16838""/><w:pgMar w:top=""1134"" w:right=""1134"" w:bottom=""1134"" w:left=""1134"" w:header=""709"" w:footer=""709"" w:gutter=""0""/></w:sectPr>" &
                        "</w:body></w:document>")
                End Using
                Return ms.ToArray()
            End Using
        End Function

        Private Shared Function Rtf(text As String) As String
            Dim sb As New StringBuilder()
            For Each ch In If(text, "")
                Select Case ch
                    Case "\"c, "{"c, "}"c : sb.Append("\"c).Append(ch)
                    Case ChrW(13), ChrW(10) : sb.Append(" ")
                    Case Else
                        Dim code = AscW(ch)
                        If code < 32 Then
                            sb.Append(" ")
                        ElseIf code < 128 Then
                            sb.Append(ch)
                        Else
                            sb.Append("\u").Append(CShort(If(code > 32767, code - 65536, code))).Append("?")
                        End If
                End Select
            Next
            Return sb.ToString()
        End Function

        Private Shared Function WriteRtf(lines As IList(Of String())) As Byte()
            Dim sb As New StringBuilder()
            sb.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl{\f0\fswiss Arial;}}\paperw11906\paperh16838\margl1134\margr1134\margt1134\margb1134\f0\fs18" & vbCrLf)
            Dim first = True
            For Each cells In lines
                If cells Is Nothing Then
                    sb.Append("\page" & vbCrLf)
                    Continue For
                End If
                If first Then sb.Append("{\b\fs28 ")
                sb.Append(String.Join("\tab ", cells.Select(Function(c) Rtf(c))))
                If first Then sb.Append("}")
                sb.Append("\par" & vbCrLf)
                first = False
            Next
            sb.Append("}")
            Return Encoding.ASCII.GetBytes(sb.ToString())
        End Function

        ' ---- Excel ----

        Private Shared Function ColumnName(index As Integer) As String
            Dim name = ""
            Dim n = index + 1
            While n > 0
                Dim m = (n - 1) Mod 26
                name = ChrW(65 + m) & name
                n = (n - 1) \ 26
            End While
            Return name
        End Function

        Private Shared Function WriteXlsx(lines As IList(Of String())) As Byte()
            Dim rows As New StringBuilder()
            Dim r = 0
            For Each cells In lines
                If cells Is Nothing Then Continue For
                r += 1
                rows.Append("<row r=""").Append(r).Append(""">")
                For i = 0 To cells.Length - 1
                    If String.IsNullOrEmpty(cells(i)) Then Continue For
                    rows.Append("<c r=""").Append(ColumnName(i)).Append(r).Append(""" t=""inlineStr""><is><t xml:space=""preserve"">").Append(Xml(cells(i))).Append("</t></is></c>")
                Next
                rows.Append("</row>")
            Next

            Using ms As New MemoryStream()
                Using zip As New ZipArchive(ms, ZipArchiveMode.Create, True)
                    AddEntry(zip, "[Content_Types].xml", XmlHead &
                        "<Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types"">" &
                        "<Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/>" &
                        "<Default Extension=""xml"" ContentType=""application/xml""/>" &
                        "<Override PartName=""/xl/workbook.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.sheet.main+xml""/>" &
                        "<Override PartName=""/xl/worksheets/sheet1.xml"" ContentType=""application/vnd.openxmlformats-officedocument.spreadsheetml.worksheet+xml""/>" &
                        "</Types>")
                    AddEntry(zip, "_rels/.rels", XmlHead &
                        "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                        "<Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""xl/workbook.xml""/>" &
                        "</Relationships>")
                    AddEntry(zip, "xl/workbook.xml", XmlHead &
                        "<workbook xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main"" xmlns:r=""http://schemas.openxmlformats.org/officeDocument/2006/relationships"">" &
                        "<sheets><sheet name=""Sheet1"" sheetId=""1"" r:id=""rId1""/></sheets></workbook>")
                    AddEntry(zip, "xl/_rels/workbook.xml.rels", XmlHead &
                        "<Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships"">" &
                        "<Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/worksheet"" Target=""worksheets/sheet1.xml""/>" &
                        "</Relationships>")
                    AddEntry(zip, "xl/worksheets/sheet1.xml", XmlHead &
                        "<worksheet xmlns=""http://schemas.openxmlformats.org/spreadsheetml/2006/main""><sheetData>" &
                        rows.ToString() & "</sheetData></worksheet>")
                End Using
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Excel 2003 XML (SpreadsheetML), which Excel opens as an .xls workbook.</summary>
        Private Shared Function WriteSpreadsheetMl(lines As IList(Of String())) As Byte()
            Dim sb As New StringBuilder()
            sb.Append("<?xml version=""1.0"" encoding=""UTF-8""?>" & vbCrLf)
            sb.Append("<?mso-application progid=""Excel.Sheet""?>" & vbCrLf)
            sb.Append("<Workbook xmlns=""urn:schemas-microsoft-com:office:spreadsheet"" xmlns:ss=""urn:schemas-microsoft-com:office:spreadsheet"">" & vbCrLf)
            sb.Append("<Worksheet ss:Name=""Sheet1""><Table>" & vbCrLf)
            For Each cells In lines
                If cells Is Nothing Then Continue For
                sb.Append("<Row>")
                For Each c In cells
                    sb.Append("<Cell><Data ss:Type=""String"">").Append(Xml(c)).Append("</Data></Cell>")
                Next
                sb.Append("</Row>" & vbCrLf)
            Next
            sb.Append("</Table></Worksheet></Workbook>" & vbCrLf)
            Return New UTF8Encoding(False).GetBytes(sb.ToString())
        End Function

        Private Shared Function WriteCsv(lines As IList(Of String())) As Byte()
            Dim sb As New StringBuilder()
            For Each cells In lines
                If cells Is Nothing Then Continue For
                sb.Append(String.Join(",", cells.Select(Function(c) """" & If(c, "").Replace("""", """""") & """"))).Append(vbCrLf)
            Next
            Return New UTF8Encoding(True).GetBytes(sb.ToString())
        End Function

    End Class

End Namespace
