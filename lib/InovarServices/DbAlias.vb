Namespace InovarServices

    Friend Module DbAlias

        ''' <summary>
        ''' Db.Q, with each result column named exactly as the query's quoted alias (AS "Nome")
        ''' spells it, for the reports that read the columns by name.
        ''' </summary>
        Friend Function QA(sqlText As String, ParamArray nv() As Object) As DataTable
            Dim dt = Db.Q(sqlText, nv)
            For Each m As Text.RegularExpressions.Match In Text.RegularExpressions.Regex.Matches(sqlText, "AS ""([^""]+)""", Text.RegularExpressions.RegexOptions.IgnoreCase)
                Dim nome = m.Groups(1).Value
                If dt.Columns.Contains(nome) Then dt.Columns(nome).ColumnName = nome
            Next
            Return dt
        End Function

    End Module

End Namespace
