' Holds, for one student, the categories of negative-grade measures and a count of negative grades
' keyed by a period string.
Imports DL54

Namespace RelatorioEstatisticoTurmaAtas
    Public Class DL54_MedidasNegativas
        Public Property Aluno As Aluno
        Public Property CategoriasMedidas As List(Of DL54_Medida_Categoria)
        Public Property TotalNegativasPeriodo As New Dictionary(Of String, Integer)
    End Class
End Namespace
