Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace DW

    ''' <summary>The warehouse's queries on the program's main database; values always travel as parameters (name, value pairs).</summary>
    Friend Module DwSql

        Public Function Q(sqlText As String, ParamArray nv() As Object) As DataTable
            Dim l As New List(Of System.Data.Common.DbParameter)
            For i As Integer = 0 To nv.Length - 2 Step 2
                ' A Nothing value is sent as DBNull.Value, so the database sees SQL NULL.
                l.Add(SQL.Parameter(CStr(nv(i)), If(nv(i + 1), DBNull.Value)))
            Next
            ' Every warehouse query runs against the program's main database.
            Return SQL.Q(BdItem.Inovar, sqlText, l.ToArray())
        End Function

        ''' <summary>
        ''' A null column is read as "", as 0 by Int, as Date.MinValue by Dat and as False by Bool,
        ''' so callers cannot tell null from those values.
        ''' </summary>
        Public Function Str(r As DataRow, col As String) As String
            Return If(IsDBNull(r(col)), "", CStr(r(col)))
        End Function

        Public Function Int(r As DataRow, col As String) As Integer
            Return If(IsDBNull(r(col)), 0, CInt(r(col)))
        End Function

        Public Function Dat(r As DataRow, col As String) As Date
            Return If(IsDBNull(r(col)), Date.MinValue, CDate(r(col)))
        End Function

        Public Function Bool(r As DataRow, col As String) As Boolean
            Return Not IsDBNull(r(col)) AndAlso CBool(r(col))
        End Function

    End Module

End Namespace
