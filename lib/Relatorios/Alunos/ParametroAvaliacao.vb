' Layout family Relatorios.Alunos.ParametroAvaliacao: the report view and the data types its callers fill.

Namespace Relatorios.Alunos.ParametroAvaliacao

    Public Class Formula

        Public Property Nota As Object
        Public Property Parametro As Object
    End Class

End Namespace
