' Layout family Relatorios.Alunos.EB205_PlanoTurma: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB205_PlanoTurma

    Public Class Construtor

        Public Property AnoLetivo As String
        Public Property DiretorTurma As Object
        Public Property MencaoDT As String
        Public Property NomeDaEscola As Object
        Public Property NomeDaTurma As Object
    End Class

End Namespace
