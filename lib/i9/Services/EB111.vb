Namespace i9.Services.Reports.Reports

    ''' <summary>The meeting-minutes reports (atas) of the pedagogical teams.</summary>
    Public NotInheritable Class EB111

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The logo table for the official header of the minutes, built from the application's
        ''' logo table (columns SecretariaRegional, EscolaDireita, EscolaEsquerda, EscolaCentro,
        ''' Rodape, Esquerda, Centro, Direita). With logosUsamConfigGeral the logos stay where the
        ''' general configuration puts them; without it the header shows the school's own logos
        ''' only: Esquerda, Centro and Direita take the school logos and the regional/ministry one
        ''' is left out. The application's table is not changed.
        ''' </summary>
        Public Shared Function TrataLogotipos(ByVal logo As DataTable, ByVal logosUsamConfigGeral As Boolean) As DataTable
            If logo Is Nothing Then Return Nothing
            Dim result = logo.Copy()
            If logosUsamConfigGeral Then Return result
            For Each r As DataRow In result.Rows
                CopyColumn(r, "EscolaEsquerda", "Esquerda")
                CopyColumn(r, "EscolaCentro", "Centro")
                CopyColumn(r, "EscolaDireita", "Direita")
                If result.Columns.Contains("SecretariaRegional") Then r("SecretariaRegional") = DBNull.Value
            Next
            result.AcceptChanges()
            Return result
        End Function

        Private Shared Sub CopyColumn(ByVal r As DataRow, ByVal fromColumn As String, ByVal toColumn As String)
            If r.Table.Columns.Contains(fromColumn) AndAlso r.Table.Columns.Contains(toColumn) Then r(toColumn) = r(fromColumn)
        End Sub

    End Class

End Namespace
