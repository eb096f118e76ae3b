' Layout family Relatorios.Alunos.EB15_sub2: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB15_sub2

    Public Class Formula
    End Class

End Namespace
