Imports InovarMais.Core

Namespace InovarServices

    ''' <summary>
    ''' The one way the services of this assembly reach the database: every query goes through
    ''' InovarMais.Core.SQL on the program's main database. Values are always parameters, given as
    ''' name/value pairs: Q("SELECT ... WHERE pk_turma = @t", "t", idTurma).
    ''' </summary>
    Friend Module Db

        ''' <summary>
        ''' nv is read as name/value pairs. The loop stops at Length - 2, so an odd trailing element
        ''' is ignored; with 5 elements, i takes only the values 0 and 2. A Nothing value becomes
        ''' DBNull.Value.
        ''' </summary>
        Private Function Pars(nv() As Object) As System.Data.Common.DbParameter()
            Dim l As New List(Of System.Data.Common.DbParameter)
            For i As Integer = 0 To nv.Length - 2 Step 2
                l.Add(SQL.Parameter(CStr(nv(i)), If(nv(i + 1), DBNull.Value)))
            Next
            Return l.ToArray()
        End Function

        Public Function Q(sqlText As String, ParamArray nv() As Object) As DataTable
            Return SQL.Q(InovarMais.Core.Shared.BdItem.Inovar, sqlText, Pars(nv))
        End Function

        ''' <summary>
        ''' This returns the count that DadosExtraTurmaService.Set compares with 0 to decide whether
        ''' to insert.
        ''' </summary>
        Public Function X(sqlText As String, ParamArray nv() As Object) As Integer
            Return SQL.X(InovarMais.Core.Shared.BdItem.Inovar, sqlText, Pars(nv))
        End Function

        ''' <summary>First column of the first row, or Nothing when there is no row.</summary>
        Public Function S(sqlText As String, ParamArray nv() As Object) As Object
            ' Both "no row" and "NULL in the first cell" give Nothing, so callers cannot tell the
            ' two apart.
            Dim dt = Q(sqlText, nv)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return Nothing
            Return dt.Rows(0)(0)
        End Function

        Public Function Int(sqlText As String, ParamArray nv() As Object) As Integer
            Dim o = S(sqlText, nv)
            ' An empty or NULL result gives 0, the same as a real 0.
            Return If(o Is Nothing, 0, CInt(o))
        End Function

        Public Function Ints(sqlText As String, ParamArray nv() As Object) As List(Of Integer)
            ' Rows whose first column is NULL are skipped rather than turned into 0.
            Return Q(sqlText, nv).Rows.Cast(Of DataRow)().Where(Function(r) Not IsDBNull(r(0))).Select(Function(r) CInt(r(0))).ToList()
        End Function

        Public Function Str(r As DataRow, col As String) As String
            ' This helper and the ones after it return a default ("" / 0 / False / Date.MinValue /
            ' Nothing) both for NULL and for a column the table lacks. A misspelled column name
            ' therefore silently yields the default.
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return ""
            Return CStr(r(col))
        End Function

        Public Function I(r As DataRow, col As String) As Integer
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return 0
            Return CInt(r(col))
        End Function

        Public Function B(r As DataRow, col As String) As Boolean
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return False
            Return CBool(r(col))
        End Function

        Public Function D(r As DataRow, col As String) As Date
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return Date.MinValue
            Return CDate(r(col))
        End Function

        Public Function DN(r As DataRow, col As String) As Date?
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return Nothing
            Return CDate(r(col))
        End Function

        Public Function Bytes(r As DataRow, col As String) As Byte()
            If Not r.Table.Columns.Contains(col) OrElse IsDBNull(r(col)) Then Return Nothing
            Return DirectCast(r(col), Byte())
        End Function

        ''' <summary>An int[] parameter value for "= ANY(@x)".</summary>
        Public Function Arr(values As IEnumerable(Of Integer)) As Integer()
            ' Nothing gives an empty array, and duplicates are removed. For example, {3, 3, 7}
            ' becomes {3, 7}.
            If values Is Nothing Then Return New Integer() {}
            Return values.Distinct().ToArray()
        End Function

    End Module

End Namespace
