' Layout family Relatorios.Alunos.EB203_FaltasPorMotivo: the heading of one column of the table (one kind of absence).

Namespace Relatorios.Alunos.EB203_FaltasPorMotivo

    Partial Public Class Coluna
        Public Property Titulo As String
    End Class

End Namespace
