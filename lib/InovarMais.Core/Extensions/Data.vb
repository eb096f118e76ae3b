Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions.Data

    Public Module DataRows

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
