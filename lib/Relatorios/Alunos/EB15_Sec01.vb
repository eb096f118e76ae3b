' Layout family Relatorios.Alunos.EB15_Sec01: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB15_Sec01

    Public Class Formula
    End Class

End Namespace
