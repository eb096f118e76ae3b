Imports System.Globalization
Imports System.Runtime.CompilerServices
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarMais.Core.Shared

Namespace InovarServices.CrystalReportsExtensions

    ''' <summary>Report-side helpers: formula texts of Crystal reports and their export formats.</summary>
    Public Module CrystalReportsExtensions

        ''' <summary>
        ''' Sets the text of the report's formula field to the value written as a Crystal formula
        ''' literal: text between single quotes, Booleans as True/False, numbers and dates as
        ''' Crystal reads them; no value gives an empty text literal.
        ''' </summary>
        <Extension>
        Public Sub SetFormula(ByVal report As ReportDocument, ByVal name As String, ByVal value As Object)
            report.DataDefinition.FormulaFields(name).Text = FormulaLiteral(value)
        End Sub

        ''' <summary>Sets the formula field to the value, given as the stated type.</summary>
        <Extension>
        Public Sub SetFormula(Of T)(ByVal report As ReportDocument, ByVal name As String, ByVal value As T)
            report.DataDefinition.FormulaFields(name).Text = FormulaLiteral(value)
        End Sub

        ''' <summary>
        ''' The value as text of a Crystal formula: single quotes doubled, line breaks as carriage
        ''' returns and, when asked, the whole text between single quotes as a string literal.
        ''' Only texts, numbers, dates and Booleans (IConvertible), so that it never applies to a form.
        ''' </summary>
        <Extension>
        Public Function ToCrystal(Of T As IConvertible)(ByVal value As T, Optional ByVal withQuotes As Boolean = False) As String
            Dim text As String = If(value Is Nothing, "", Convert.ToString(value, CultureInfo.CurrentCulture))
            Dim escaped As String = text.Replace("'", "''").Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
            Return If(withQuotes, "'" & escaped & "'", escaped)
        End Function

        ''' <summary>The Crystal export format of a download type.</summary>
        <Extension>
        Public Function ToCrystalFormat(ByVal contentType As DownloadContentType) As ExportFormatType
            Select Case contentType
                Case DownloadContentType.Word, DownloadContentType.Docx
                    Return ExportFormatType.WordForWindows
                Case DownloadContentType.Excel
                    Return ExportFormatType.Excel
                Case DownloadContentType.xlsx
                    Return ExportFormatType.ExcelWorkbook
                Case DownloadContentType.Csv
                    Return ExportFormatType.CharacterSeparatedValues
                Case Else
                    Return ExportFormatType.PortableDocFormat
            End Select
        End Function

        Private Function FormulaLiteral(ByVal value As Object) As String
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return "''"
            If TypeOf value Is Boolean Then Return If(CBool(value), "True", "False")
            If TypeOf value Is Date Then
                Dim d As Date = CDate(value)
                If d.TimeOfDay = TimeSpan.Zero Then Return String.Format(CultureInfo.InvariantCulture, "Date({0}, {1}, {2})", d.Year, d.Month, d.Day)
                Return String.Format(CultureInfo.InvariantCulture, "DateTime({0}, {1}, {2}, {3}, {4}, {5})", d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second)
            End If
            If TypeOf value Is Byte OrElse TypeOf value Is SByte OrElse TypeOf value Is Short OrElse TypeOf value Is UShort OrElse
               TypeOf value Is Integer OrElse TypeOf value Is UInteger OrElse TypeOf value Is Long OrElse TypeOf value Is ULong OrElse
               TypeOf value Is Single OrElse TypeOf value Is Double OrElse TypeOf value Is Decimal Then
                Return Convert.ToString(value, CultureInfo.InvariantCulture)
            End If
            Return ToCrystal(Convert.ToString(value, CultureInfo.CurrentCulture), True)
        End Function

    End Module

End Namespace
