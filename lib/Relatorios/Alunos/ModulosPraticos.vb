' Layout family Relatorios.Alunos.ModulosPraticos: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.ModulosPraticos

    Public Class Formula
    End Class

End Namespace
