Imports System.IO
Imports NPOI.SS.UserModel
Imports NPOI.SS.Util
Imports NPOI.XSSF.UserModel

Namespace i9.ExcelManager

    Public Enum HorizontalAlignment
        General = 0
        Left = 1
        Center = 2
        Centered = Center
        Right = 3
        Justify = 5
    End Enum

    ''' <summary>The named cell styles of a workbook: titles and headings.</summary>
    Public Enum NamedCellStyle
        Normal = 0
        Title = 1
        Heading1 = 2
        Heading2 = 3
        Heading3 = 4
        Heading4 = 5
    End Enum

    ''' <summary>The look of a table: a header row filled in the style's colour, the rows framed.</summary>
    Public Enum TableStyleType
        TableStyleLight9 = 9
        TableStyleMedium2 = 102
        TableStyleMedium9 = 109
    End Enum

    ''' <summary>Where a table was written: first and last row and column (1-based).</summary>
    Public Class TableRange
        Public Property StartRowIndex As Integer
        Public Property StartColumnIndex As Integer
        Public Property EndRowIndex As Integer
        Public Property EndColumnIndex As Integer
    End Class

    ''' <summary>
    ''' An xlsx workbook built row by row (AddShet, CreatSingleShet and AddRow) or cell by cell
    ''' (SetCellValueWithSpan, AddTable: rows and columns counted from 1); AsByteArray and
    ''' AsStream give the finished file.
    ''' </summary>
    Public Class PrettyXLSX
        Implements IDisposable

        ''' <summary>One cell of a row: its value, how many columns it spans, its fill colour (an Excel colour index; 64 is none), alignment and number format.</summary>
        Public Class Cell
            Public Property Value As Object
            Public Property ColumnSpan As Integer
            Public Property BackgroundColor As Short
            Public Property Align As HorizontalAlignment
            Public Property Format As String

            Public Sub New(ByVal Value As Object, Optional ByVal ColumnSpan As Integer = 1, Optional ByVal BackgroundColor As Short = 64, Optional ByVal Align As HorizontalAlignment = HorizontalAlignment.General, Optional ByVal Format As String = Nothing)
                Me.Value = Value
                Me.ColumnSpan = Math.Max(1, ColumnSpan)
                Me.BackgroundColor = BackgroundColor
                Me.Align = Align
                Me.Format = Format
            End Sub
        End Class

        Private _Workbook As XSSFWorkbook = New XSSFWorkbook()
        Private _Current As ISheet
        Private _NextRow As Integer
        Private ReadOnly _Styles As New Dictionary(Of String, ICellStyle)

        ''' <summary>Adds a sheet holding the rows, each column columnWidth characters wide; linhasFixas rows at the top stay in view.</summary>
        Public Sub AddShet(ByVal rows As IEnumerable(Of Cell()), ByVal name As String, Optional ByVal columnWidth As Integer = 10, Optional ByVal linhasFixas As Integer = 0)
            CreatSingleShet(name)
            If columnWidth > 0 Then _Current.DefaultColumnWidth = columnWidth
            If rows IsNot Nothing Then
                For Each r In rows
                    AddRow(r)
                Next
            End If
            If linhasFixas > 0 Then _Current.CreateFreezePane(0, linhasFixas)
        End Sub

        ''' <summary>Adds a sheet (with a unique, valid name) and makes it the one AddRow writes to.</summary>
        Public Sub CreatSingleShet(ByVal name As String)
            Dim safe As String = WorkbookUtil.CreateSafeSheetName(If(String.IsNullOrWhiteSpace(name), "Folha" & (_Workbook.NumberOfSheets + 1), name))
            Dim unique As String = safe
            Dim n As Integer = 2
            While _Workbook.GetSheet(unique) IsNot Nothing
                Dim suffix = " (" & n & ")"
                unique = safe.Substring(0, Math.Min(safe.Length, 31 - suffix.Length)) & suffix
                n += 1
            End While
            _Current = _Workbook.CreateSheet(unique)
            _NextRow = 0
        End Sub

        ''' <summary>Writes the cells as the next row of the current sheet, a cell spanning several columns being merged over them.</summary>
        Public Sub AddRow(ByVal cells As Cell())
            EnsureSheet()
            Dim row = _Current.CreateRow(_NextRow)
            Dim col As Integer = 0
            If cells IsNot Nothing Then
                For Each c In cells
                    If c Is Nothing Then
                        col += 1
                        Continue For
                    End If
                    Dim style = GetStyle(c.Align, c.BackgroundColor, c.Format, NamedCellStyle.Normal)
                    For k = 0 To c.ColumnSpan - 1
                        Dim target = row.CreateCell(col + k)
                        target.CellStyle = style
                        If k = 0 Then SetValue(target, c.Value)
                    Next
                    If c.ColumnSpan > 1 Then _Current.AddMergedRegion(New CellRangeAddress(_NextRow, _NextRow, col, col + c.ColumnSpan - 1))
                    col += c.ColumnSpan
                Next
            End If
            _NextRow += 1
        End Sub

        ''' <summary>Writes the text at (rowIndex, columnIndex), merged over rowSpan rows and colSpan columns (0 or 1: one), in the named style and alignment.</summary>
        Public Sub SetCellValueWithSpan(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal value As String, ByVal rowSpan As Integer, ByVal colSpan As Integer, Optional ByVal style As NamedCellStyle = NamedCellStyle.Normal, Optional ByVal align As HorizontalAlignment = HorizontalAlignment.General)
            EnsureSheet()
            Dim r0 = rowIndex - 1, c0 = columnIndex - 1
            Dim rows = Math.Max(1, rowSpan), cols = Math.Max(1, colSpan)
            Dim cellStyle = GetStyle(align, 64, Nothing, style)
            For r = r0 To r0 + rows - 1
                Dim row = If(_Current.GetRow(r), _Current.CreateRow(r))
                For c = c0 To c0 + cols - 1
                    Dim target = If(row.GetCell(c), row.CreateCell(c))
                    target.CellStyle = cellStyle
                    If r = r0 AndAlso c = c0 Then SetValue(target, value)
                Next
            Next
            If rows > 1 OrElse cols > 1 Then _Current.AddMergedRegion(New CellRangeAddress(r0, r0 + rows - 1, c0, c0 + cols - 1))
            _NextRow = Math.Max(_NextRow, r0 + rows)
        End Sub

        ''' <summary>As above, centred when asked, in the normal style.</summary>
        Public Sub SetCellValueWithSpan(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal value As String, ByVal rowSpan As Integer, ByVal colSpan As Integer, ByVal centered As Boolean)
            SetCellValueWithSpan(rowIndex, columnIndex, value, rowSpan, colSpan, NamedCellStyle.Normal, If(centered, HorizontalAlignment.Center, HorizontalAlignment.General))
        End Sub

        ''' <summary>Writes the table at (rowIndex, columnIndex): a header row of column names and the rows under it, framed, the header filled.</summary>
        Public Function AddTable(ByVal dt As DataTable, ByVal rowIndex As Integer, ByVal columnIndex As Integer, Optional ByVal tableStyle As TableStyleType = TableStyleType.TableStyleMedium9) As TableRange
            EnsureSheet()
            Dim r0 = rowIndex - 1, c0 = columnIndex - 1
            Dim fill As Short = If(tableStyle = TableStyleType.TableStyleLight9, IndexedColors.Grey25Percent.Index, IndexedColors.LightCornflowerBlue.Index)
            Dim headerStyle = GetStyle(HorizontalAlignment.Center, fill, Nothing, NamedCellStyle.Heading4, True)
            Dim bodyStyle = GetStyle(HorizontalAlignment.General, 64, Nothing, NamedCellStyle.Normal, True)
            Dim cols = If(dt Is Nothing, 0, dt.Columns.Count)
            Dim header = If(_Current.GetRow(r0), _Current.CreateRow(r0))
            For c = 0 To cols - 1
                Dim target = header.CreateCell(c0 + c)
                target.SetCellValue(dt.Columns(c).ColumnName)
                target.CellStyle = headerStyle
            Next
            Dim r = r0 + 1
            If dt IsNot Nothing Then
                For Each dr As DataRow In dt.Rows
                    Dim row = If(_Current.GetRow(r), _Current.CreateRow(r))
                    For c = 0 To cols - 1
                        Dim target = row.CreateCell(c0 + c)
                        SetValue(target, dr(c))
                        target.CellStyle = bodyStyle
                    Next
                    r += 1
                Next
            End If
            _NextRow = Math.Max(_NextRow, r)
            Return New TableRange With {.StartRowIndex = rowIndex, .StartColumnIndex = columnIndex, .EndRowIndex = r, .EndColumnIndex = columnIndex + Math.Max(cols, 1) - 1}
        End Function

        ''' <summary>Widens every used column of every sheet to its content.</summary>
        Public Sub AutoFitAllSheetColumns()
            For i = 0 To _Workbook.NumberOfSheets - 1
                Dim sheet = _Workbook.GetSheetAt(i)
                Dim last As Integer = 0
                For r = sheet.FirstRowNum To sheet.LastRowNum
                    Dim row = sheet.GetRow(r)
                    If row IsNot Nothing Then last = Math.Max(last, row.LastCellNum)
                Next
                For c = 0 To last - 1
                    sheet.AutoSizeColumn(c, True)
                Next
            Next
        End Sub

        ''' <summary>The workbook as the bytes of an xlsx file.</summary>
        Public ReadOnly Property AsByteArray As Byte()
            Get
                EnsureSheet()
                Using ms As New MemoryStream()
                    _Workbook.Write(ms, True)
                    Return ms.ToArray()
                End Using
            End Get
        End Property

        ''' <summary>The workbook as an xlsx file in a new stream, positioned at its start.</summary>
        Public Function AsStream() As Stream
            Return New MemoryStream(AsByteArray)
        End Function

        Private Sub EnsureSheet()
            If _Current Is Nothing Then CreatSingleShet("Folha1")
        End Sub

        Private Sub SetValue(ByVal target As ICell, ByVal value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return
            Select Case Type.GetTypeCode(value.GetType())
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32,
                     TypeCode.Int64, TypeCode.UInt64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    target.SetCellValue(Convert.ToDouble(value))
                Case TypeCode.Boolean
                    target.SetCellValue(CBool(value))
                Case TypeCode.DateTime
                    target.SetCellValue(CDate(value).ToString("dd/MM/yyyy"))
                Case Else
                    Dim text = Convert.ToString(value)
                    Dim number As Double
                    ' A text cell given a number format holds a number written as text ("12,50"): it is stored as the number.
                    If target.CellStyle IsNot Nothing AndAlso target.CellStyle.DataFormat <> 0 AndAlso Double.TryParse(text, number) Then
                        target.SetCellValue(number)
                    Else
                        target.SetCellValue(text)
                    End If
            End Select
        End Sub

        Private Function GetStyle(ByVal align As HorizontalAlignment, ByVal fill As Short, ByVal format As String, ByVal named As NamedCellStyle, Optional ByVal bordered As Boolean = False) As ICellStyle
            Dim key = String.Join("|", align, fill, format, named, bordered)
            Dim style As ICellStyle = Nothing
            If _Styles.TryGetValue(key, style) Then Return style
            style = _Workbook.CreateCellStyle()
            style.Alignment = CType(CInt(align), NPOI.SS.UserModel.HorizontalAlignment)
            style.VerticalAlignment = VerticalAlignment.Center
            If fill <> 64 Then
                style.FillForegroundColor = fill
                style.FillPattern = FillPattern.SolidForeground
            End If
            If Not String.IsNullOrEmpty(format) Then style.DataFormat = _Workbook.CreateDataFormat().GetFormat(format)
            If bordered Then
                style.BorderTop = BorderStyle.Thin
                style.BorderBottom = BorderStyle.Thin
                style.BorderLeft = BorderStyle.Thin
                style.BorderRight = BorderStyle.Thin
            End If
            If named <> NamedCellStyle.Normal Then
                Dim font = _Workbook.CreateFont()
                font.IsBold = True
                Select Case named
                    Case NamedCellStyle.Title : font.FontHeightInPoints = 18
                    Case NamedCellStyle.Heading1 : font.FontHeightInPoints = 15
                    Case NamedCellStyle.Heading2 : font.FontHeightInPoints = 13
                    Case Else : font.FontHeightInPoints = 11
                End Select
                style.SetFont(font)
                If named = NamedCellStyle.Heading1 OrElse named = NamedCellStyle.Heading2 Then style.BorderBottom = BorderStyle.Medium
            End If
            _Styles(key) = style
            Return style
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If _Workbook IsNot Nothing Then
                _Workbook.Close()
                _Workbook = Nothing
            End If
        End Sub

    End Class

End Namespace
