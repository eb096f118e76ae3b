Namespace InovarSisoDal.CentralCandidaturas

    ''' <summary>A candidature of a child to the schools of the central candidature system: the child, the guardian and the schools asked for, by preference.</summary>
    Public Class CandidaturaCab
        Public Property NomeAluno As String = ""
        Public Property NomeEncEduc As String = ""
        Public Property NumeroDeIdentificacao As String = ""
        Public Property CandidaturaTardia As Boolean
        Public Property LinhasCandidatura As New List(Of LinhaCandidatura)
    End Class

    ''' <summary>One school asked for in a candidature, in its order of preference.</summary>
    Public Class LinhaCandidatura
        Public Property CodigoAgrupamento As Integer
        Public Property OrdemPreferencia As Integer
        Public Property NomeEscola As String = ""
        Public Property NomeCurso As String = ""
        Public Property AnoCurricular As Integer
        Public Property AnoDescricao As String = ""
    End Class

End Namespace
