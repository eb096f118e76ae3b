' Plain queries of the DAL's factories over a provider's connection (a connection string of the
' settings file); values travel as parameters given as name, value pairs.
Namespace InovarDal

    Friend NotInheritable Class DalSql

        Public Const Ident As String = "Identificacao"
        Public Const Profissional As String = "Profissional"

        Private Shared Function Pairs(nameValues As Object()) As List(Of KeyValuePair(Of String, Object))
            Dim l As New List(Of KeyValuePair(Of String, Object))
            For i = 0 To nameValues.Length - 2 Step 2
                l.Add(New KeyValuePair(Of String, Object)(CStr(nameValues(i)), nameValues(i + 1)))
            Next
            Return l
        End Function

        Public Shared Function Q(provider As String, sql As String, ParamArray nameValues As Object()) As DataTable
            Return SubSonic.DataService.GetDataTable(provider, sql, Pairs(nameValues))
        End Function

        Public Shared Function S(provider As String, sql As String, ParamArray nameValues As Object()) As Object
            Dim o = SubSonic.DataService.ExecuteScalar(provider, sql, Pairs(nameValues))
            Return If(o Is DBNull.Value, Nothing, o)
        End Function

        ''' <summary>The value of a column of a row, or the default when it is NULL.</summary>
        Public Shared Function V(Of T)(r As DataRow, column As String, Optional def As T = Nothing) As T
            Dim o = r(column)
            If o Is Nothing OrElse o Is DBNull.Value Then Return def
            Dim tt = If(Nullable.GetUnderlyingType(GetType(T)), GetType(T))
            If tt.IsEnum Then Return CType([Enum].ToObject(tt, Convert.ToInt32(o)), Object)
            Return CType(Convert.ChangeType(o, tt), Object)
        End Function

        Public Shared Function Ints(dt As DataTable, column As String) As List(Of Integer)
            Return dt.Rows.Cast(Of DataRow)().Where(Function(r) r(column) IsNot DBNull.Value).Select(Function(r) Convert.ToInt32(r(column))).ToList()
        End Function

    End Class

End Namespace
