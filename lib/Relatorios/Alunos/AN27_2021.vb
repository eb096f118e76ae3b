' Layout family Relatorios.Alunos.AN27_2021: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.AN27_2021.Formula

    Public Class Nota
    End Class

End Namespace
