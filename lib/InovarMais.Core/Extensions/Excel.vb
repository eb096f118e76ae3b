Imports System.IO
Imports System.Runtime.CompilerServices
Imports NPOI.SS.UserModel
Imports NPOI.XSSF.UserModel

Namespace InovarMais.Core.Extensions

    ''' <summary>Writes a table into an Excel workbook (xlsx): a header row of column names, then one row per table row.</summary>
    Public Module ExcelExport

        ''' <summary>
        ''' The bytes of a new xlsx workbook holding the table. semCabecalho leaves out the header row;
        ''' nomeFolha names the sheet (the table's name, or "Folha1", when empty).
        ''' </summary>
        <Extension>
        Public Function ExportToNewXLSXByteArrayExcel(ByVal dt As DataTable, Optional ByVal semCabecalho As Boolean = False, Optional ByVal nomeFolha As String = "") As Byte()
            ' The workbook is built in memory and copied out as an array; through WriteWorkbook,
            ' this single sheet always has its columns auto-sized.
            Using ms As New MemoryStream()
                WriteWorkbook(dt, ms, semCabecalho, nomeFolha)
                Return ms.ToArray()
            End Using
        End Function

        ''' <summary>Writes the table as an xlsx workbook, with a header row, into the stream.</summary>
        <Extension>
        Public Sub ToExcelStream(ByVal dt As DataTable, ByVal stream As Stream)
            ' The table is written to bytes first, then copied into the stream, which is rewound
            ' when it can seek so the caller reads from the start.
            Dim bytes = ExportToNewXLSXByteArrayExcel(dt)
            stream.Write(bytes, 0, bytes.Length)
            If stream.CanSeek Then stream.Position = 0
        End Sub

        ''' <summary>The bytes of a new xlsx workbook with one sheet per table, named by its key; ajustarColunas widens the columns to their content.</summary>
        <Extension>
        Public Function ExportToNewByteArrayExcel(ByVal tables As IDictionary(Of String, DataTable), Optional ByVal ajustarColunas As Boolean = False) As Byte()
            Dim wb As New XSSFWorkbook()
            If tables IsNot Nothing Then
                For Each kv In tables
                    ' Each entry becomes one sheet with a header row, named by its key, or by the
                    ' table's name or "FolhaN" when the key is blank.
                    WriteSheet(wb, kv.Value, False, kv.Key, ajustarColunas)
                Next
            End If
            ' An empty or Nothing dictionary still yields a workbook with one blank sheet.
            If wb.NumberOfSheets = 0 Then wb.CreateSheet("Folha1")
            Using ms As New MemoryStream()
                ' True leaves the memory stream open after Write, so ToArray can still read it.
                wb.Write(ms, True)
                Return ms.ToArray()
            End Using
        End Function

        Private Sub WriteWorkbook(ByVal dt As DataTable, ByVal target As Stream, ByVal semCabecalho As Boolean, ByVal nomeFolha As String)
            Dim wb As New XSSFWorkbook()
            WriteSheet(wb, dt, semCabecalho, nomeFolha, True)
            wb.Write(target, True)
        End Sub

        Private Sub WriteSheet(ByVal wb As XSSFWorkbook, ByVal dt As DataTable, ByVal semCabecalho As Boolean, ByVal nomeFolha As String, ByVal ajustarColunas As Boolean)
            ' The name comes from nomeFolha, then the table's name, then "Folha" with the sheet
            ' count plus one; for example, a third unnamed sheet becomes "Folha3".
            Dim name As String = If(Not String.IsNullOrWhiteSpace(nomeFolha), nomeFolha, If(dt IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(dt.TableName), dt.TableName, "Folha" & (wb.NumberOfSheets + 1)))
            ' CreateSafeSheetName replaces characters Excel forbids in sheet names and cuts the
            ' name to Excel's length limit.
            name = NPOI.SS.Util.WorkbookUtil.CreateSafeSheetName(name)
            Dim unique = name, n = 2
            While wb.GetSheet(unique) IsNot Nothing
                ' A name already taken gets " (2)", " (3)" and so on after its first 27
                ' characters, so a second "Vendas" sheet becomes "Vendas (2)".
                unique = name.Substring(0, Math.Min(name.Length, 27)) & " (" & n & ")"
                n += 1
            End While
            Dim sheet As ISheet = wb.CreateSheet(unique)
            Dim rowIndex As Integer = 0
            ' A Nothing table leaves the named sheet empty.
            If dt IsNot Nothing Then
                If Not semCabecalho Then
                    Dim headerStyle = wb.CreateCellStyle()
                    Dim headerFont = wb.CreateFont()
                    headerFont.IsBold = True
                    headerStyle.SetFont(headerFont)
                    Dim header = sheet.CreateRow(rowIndex)
                    For c = 0 To dt.Columns.Count - 1
                        Dim cell = header.CreateCell(c)
                        cell.SetCellValue(dt.Columns(c).ColumnName)
                        cell.CellStyle = headerStyle
                    Next
                    rowIndex += 1
                End If
                ' A single date style is created per sheet and shared by every date cell written
                ' below.
                Dim dateStyle = wb.CreateCellStyle()
                dateStyle.DataFormat = wb.CreateDataFormat().GetFormat("dd/mm/yyyy")
                For Each r As DataRow In dt.Rows
                    Dim row = sheet.CreateRow(rowIndex)
                    For c = 0 To dt.Columns.Count - 1
                        SetCell(row.CreateCell(c), r(c), dateStyle)
                    Next
                    rowIndex += 1
                Next
                If ajustarColunas Then
                    ' Auto-sizing stops at the first 100 columns; later columns keep the default
                    ' width.
                    For c = 0 To Math.Min(dt.Columns.Count, 100) - 1
                        sheet.AutoSizeColumn(c)
                    Next
                End If
            End If
        End Sub

        Friend Sub SetCell(ByVal cell As ICell, ByVal value As Object, ByVal dateStyle As ICellStyle)
            ' Nothing and DBNull leave the cell blank.
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    ' Every numeric type is written as a Double, so large Int64 or Decimal values
                    ' can lose digits.
                    cell.SetCellValue(Convert.ToDouble(value))
                Case TypeCode.Boolean
                    cell.SetCellValue(CBool(value))
                Case TypeCode.DateTime
                    cell.SetCellValue(CDate(value))
                    ' A date is stored as a number, and only the dd/mm/yyyy style makes it display
                    ' as a date.
                    If dateStyle IsNot Nothing Then cell.CellStyle = dateStyle
                Case Else
                    ' Anything else, strings included, is written as its text.
                    cell.SetCellValue(Convert.ToString(value))
            End Select
        End Sub

    End Module

End Namespace
