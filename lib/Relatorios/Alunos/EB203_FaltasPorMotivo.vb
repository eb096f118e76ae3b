' Layout family Relatorios.Alunos.EB203_FaltasPorMotivo: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB203_FaltasPorMotivo

    Public Class Coluna
    End Class

End Namespace
