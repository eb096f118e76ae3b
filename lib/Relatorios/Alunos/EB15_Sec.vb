' Layout family Relatorios.Alunos.EB15_Sec: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.EB15_Sec

    Public Class Formula
    End Class

End Namespace
