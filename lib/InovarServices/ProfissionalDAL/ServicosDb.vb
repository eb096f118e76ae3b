Imports InovarMais.Core

Namespace InovarProfissionalDAL.DAL

    ''' <summary>
    ''' The way the services of this assembly reach the professional courses' database: every query
    ''' goes through InovarMais.Core.SQL; values are name/value pairs turned into parameters.
    ''' </summary>
    Friend Module ServicosDb

        ''' <summary>
        ''' Reads the array as name, value, name, value; the loop stops at Length - 2, so a trailing
        ''' name without a value is dropped, and a Nothing value is sent as DBNull. For example,
        ''' ("t", 5, "p", Nothing) gives t = 5 and p = NULL.
        ''' </summary>
        Private Function Pars(nv() As Object) As System.Data.Common.DbParameter()
            Dim l As New List(Of System.Data.Common.DbParameter)
            For i As Integer = 0 To nv.Length - 2 Step 2
                l.Add(SQL.Parameter(CStr(nv(i)), If(nv(i + 1), DBNull.Value)))
            Next
            Return l.ToArray()
        End Function

        Public Function Q(sqlText As String, ParamArray nv() As Object) As DataTable
            ' Every query runs against the Profissional database.
            Return SQL.Q(InovarMais.Core.Shared.BdItem.Profissional, sqlText, Pars(nv))
        End Function

        Public Function Ints(sqlText As String, ParamArray nv() As Object) As List(Of Integer)
            ' Rows whose first column is NULL are skipped rather than read as 0.
            Return Q(sqlText, nv).Rows.Cast(Of DataRow)().Where(Function(r) Not IsDBNull(r(0))).Select(Function(r) CInt(r(0))).ToList()
        End Function

        Public Function Int(sqlText As String, ParamArray nv() As Object) As Integer
            Dim dt = Q(sqlText, nv)
            ' No row and a NULL first column both give 0, so callers cannot tell them from a
            ' stored 0.
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return 0
            Return CInt(dt.Rows(0)(0))
        End Function

        Public Function Str(sqlText As String, ParamArray nv() As Object) As String
            Dim dt = Q(sqlText, nv)
            ' No row and NULL both give "", like Int's 0.
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)(0)) Then Return ""
            Return CStr(dt.Rows(0)(0))
        End Function

    End Module

End Namespace
