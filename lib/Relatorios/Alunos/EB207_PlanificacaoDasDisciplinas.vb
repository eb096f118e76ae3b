' Layout family Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB207_PlanificacaoDasDisciplinas

    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property IDRelatorio As String
        Public Property NomeTurma As String
    End Class

    Public Class Dados

        Public Property Disciplina As String
        Public Property Modulo As String
        Public Property Planificacoes As Object
    End Class

End Namespace
