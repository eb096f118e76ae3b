' Collects the output of a grade-distribution report: a list of DataTables with subject data, a
' list with subject totals, and summary figures comparing the class with its year.
Namespace RelatorioEstatisticoTurmaAtas
    Public Class DistribuicaoAvaliacoesAlunosResult
        Public Sub New()
            DadosDisciplinas = New List(Of DataTable)
            TotaisDisciplinas = New List(Of DataTable)
            TotaisTurmaAno = New TotaisMediasAnoTurma
        End Sub

        Public Property DadosDisciplinas As List(Of DataTable)

        Public Property TotaisDisciplinas As List(Of DataTable)

        Public Property TotaisTurmaAno As TotaisMediasAnoTurma

        ''' <summary>
        ''' The constructor does not set this, so it stays Nothing until it is assigned.
        ''' </summary>
        Public Property TotaisTurmaAnoAsDataTable As DataTable
    End Class
End Namespace
