' Layout family Relatorios.Alunos.EB113b: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB113b

    Public Class Formula

        Public Property Data As Object
        Public Property Docente As Object
        Public Property Grau As Object
        Public Property LegendaGraus As Object
        Public Property NomeAluno As Object
        Public Property NumAluno As Object
        Public Property TextoComportamento As Object
        Public Property Turma As String
    End Class

End Namespace
