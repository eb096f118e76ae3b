Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Data

    Public Module DataRows

        ''' <summary>The row's value in the column; Nothing when the row or the column is missing or the value is DBNull.</summary>
        <Extension>
        Public Function [Try](ByVal row As DataRow, ByVal column As String) As Object
            If row Is Nothing OrElse row.Table Is Nothing OrElse Not row.Table.Columns.Contains(column) Then Return Nothing
            Dim value = row(column)
            If TypeOf value Is DBNull Then Return Nothing
            Return value
        End Function

        <Extension>
        Public Function [Try](ByVal row As DataRowView, ByVal column As String) As Object
            If row Is Nothing Then Return Nothing
            Return [Try](row.Row, column)
        End Function

        ''' <summary>
        ''' The row's value in the column, converted to T; the fallback when the row or the column
        ''' is missing, the value is DBNull, or it does not convert.
        ''' </summary>
        <Extension>
        Public Function [Try](Of T)(ByVal row As DataRow, ByVal column As String, Optional ByVal fallback As T = Nothing) As T
            If row Is Nothing OrElse row.Table Is Nothing OrElse Not row.Table.Columns.Contains(column) Then Return fallback
            Return ConvertOr(row(column), fallback)
        End Function

        <Extension>
        Public Function [Try](Of T)(ByVal row As DataRowView, ByVal column As String, Optional ByVal fallback As T = Nothing) As T
            If row Is Nothing Then Return fallback
            Return [Try](row.Row, column, fallback)
        End Function

    End Module

    Public Module DataTables

        ''' <summary>
        ''' One new T per row, each public writable property (or field) of T set from the column of
        ''' the same name (case ignored), converted to the member's type; missing columns and DBNull
        ''' leave the member as it is.
        ''' </summary>
        <Extension>
        Public Function ToTypedList(Of T As New)(ByVal dt As DataTable) As List(Of T)
            Dim result As New List(Of T)
            If dt Is Nothing Then Return result
            Dim props = GetType(T).GetProperties(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).
                Where(Function(p) p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso dt.Columns.Contains(p.Name)).ToList()
            Dim fields = GetType(T).GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).
                Where(Function(f) Not f.IsInitOnly AndAlso dt.Columns.Contains(f.Name)).ToList()
            For Each r As DataRow In dt.Rows
                Dim item As New T()
                Dim boxed As Object = item
                For Each p In props
                    Dim v = r(p.Name)
                    If TypeOf v Is DBNull Then Continue For
                    p.SetValue(boxed, ConvertTo(v, p.PropertyType), Nothing)
                Next
                For Each f In fields
                    Dim v = r(f.Name)
                    If TypeOf v Is DBNull Then Continue For
                    f.SetValue(boxed, ConvertTo(v, f.FieldType))
                Next
                result.Add(DirectCast(boxed, T))
            Next
            Return result
        End Function

        Private Function ConvertTo(ByVal value As Object, ByVal target As Type) As Object
            If target.IsInstanceOfType(value) Then Return value
            Dim u = Nullable.GetUnderlyingType(target)
            Dim t = If(u, target)
            If t.IsEnum Then
                If TypeOf value Is String Then Return [Enum].Parse(t, CStr(value), True)
                Return [Enum].ToObject(t, Convert.ToInt64(value))
            End If
            If t Is GetType(String) Then Return Convert.ToString(value)
            If t Is GetType(Boolean) AndAlso TypeOf value Is String Then
                Dim s = CStr(value).Trim()
                If s = "1" Then Return True
                If s = "0" Then Return False
            End If
            Return Convert.ChangeType(value, t, Globalization.CultureInfo.CurrentCulture)
        End Function

        ''' <summary>The first row of the table; Nothing when it has none.</summary>
        <Extension>
        Public Function GetFirstRow(ByVal dt As DataTable) As DataRow
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)
        End Function

        ''' <summary>The first row's value in the column, converted to T; T's default when there is none.</summary>
        <Extension>
        Public Function FirstCell(Of T)(ByVal dt As DataTable, ByVal column As Integer) As T
            If dt Is Nothing OrElse dt.Rows.Count = 0 OrElse column >= dt.Columns.Count Then Return Nothing
            Return ConvertOr(Of T)(dt.Rows(0)(column), Nothing)
        End Function

        ''' <summary>A view of the table ordered by the column.</summary>
        <Extension>
        Public Function Sort(ByVal dt As DataTable, ByVal column As String, ByVal ascending As Boolean) As DataView
            Dim dv As New DataView(dt)
            dv.Sort = "[" & column & "]" & If(ascending, " ASC", " DESC")
            Return dv
        End Function

        ''' <summary>Puts the rows of the table itself in the order of the column.</summary>
        <Extension>
        Public Sub OrderBy(ByVal dt As DataTable, ByVal column As String, ByVal ascending As Boolean)
            If dt Is Nothing OrElse dt.Rows.Count < 2 Then Return
            Dim sorted As DataTable = Sort(dt, column, ascending).ToTable()
            dt.Rows.Clear()
            For Each r As DataRow In sorted.Rows
                dt.ImportRow(r)
            Next
            dt.AcceptChanges()
        End Sub

        ''' <summary>The distinct values, converted to T, of the column in the rows.</summary>
        <Extension>
        Public Function Distinct(Of T)(ByVal rows As IEnumerable(Of DataRow), ByVal column As String) As IEnumerable(Of T)
            Return rows.Select(Function(r) ConvertOr(Of T)(r(column), Nothing)).Distinct().ToList()
        End Function

        ''' <summary>The distinct non-null values of the column, as integers.</summary>
        <Extension>
        Public Function Distinct(ByVal dt As DataTable, ByVal column As String) As List(Of Integer)
            Return ColumnAsList(dt, column).Distinct().ToList()
        End Function

        ''' <summary>The distinct values, converted to T, of the column in the table's rows.</summary>
        <Extension>
        Public Function Distinct(Of T)(ByVal dt As DataTable, ByVal column As String) As List(Of T)
            If dt Is Nothing Then Return New List(Of T)
            Return dt.Rows.Cast(Of DataRow)().Where(Function(r) Not r.IsNull(column)).Select(Function(r) ConvertOr(Of T)(r(column), Nothing)).Distinct().ToList()
        End Function

        ''' <summary>The non-null values of the column (the first one when none is named), in row order, converted to T.</summary>
        <Extension>
        Public Function ColumnAsList(Of T)(ByVal dt As DataTable, Optional ByVal column As String = Nothing) As List(Of T)
            Dim result As New List(Of T)
            If dt Is Nothing OrElse dt.Columns.Count = 0 Then Return result
            Dim col As DataColumn = If(String.IsNullOrEmpty(column), dt.Columns(0), dt.Columns(column))
            For Each r As DataRow In dt.Rows
                If Not r.IsNull(col) Then result.Add(ConvertOr(Of T)(r(col), Nothing))
            Next
            Return result
        End Function

        ''' <summary>The non-null values of the column, in row order, as integers.</summary>
        <Extension>
        Public Function ColumnAsList(ByVal dt As DataTable, ByVal column As String) As List(Of Integer)
            Dim result As New List(Of Integer)
            If dt Is Nothing Then Return result
            For Each r As DataRow In dt.Rows
                If Not r.IsNull(column) Then result.Add(ConvertOr(Of Integer)(r(column), 0))
            Next
            Return result
        End Function

        ''' <summary>A new table with the table's columns and the rows that match the filter (a DataTable.Select expression), in order.</summary>
        <Extension>
        Public Function SelectToDT(ByVal dt As DataTable, ByVal filter As String) As DataTable
            If dt Is Nothing Then Return Nothing
            Dim result = dt.Clone()
            For Each r In dt.Select(filter)
                result.ImportRow(r)
            Next
            result.AcceptChanges()
            Return result
        End Function

        ''' <summary>Removes the rows from the collection (rows not in it are passed over).</summary>
        <Extension>
        Public Sub RemoveRange(ByVal rows As DataRowCollection, ByVal toRemove As IEnumerable(Of DataRow))
            If toRemove Is Nothing Then Return
            For Each r In toRemove.ToList()
                If rows.IndexOf(r) >= 0 Then rows.Remove(r)
            Next
        End Sub

        ''' <summary>Inserts, at the position, a new row holding the given values in column order.</summary>
        <Extension>
        Public Sub InsertInNewRowAtPosition(ByVal dt As DataTable, ByVal position As Integer, ByVal ParamArray values() As Object)
            Dim r = dt.NewRow()
            For i = 0 To Math.Min(values.Length, dt.Columns.Count) - 1
                r(i) = If(values(i), DBNull.Value)
            Next
            dt.Rows.InsertAt(r, position)
        End Sub

    End Module

End Namespace
