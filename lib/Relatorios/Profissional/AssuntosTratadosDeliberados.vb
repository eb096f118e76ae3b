' Layout family Relatorios.Profissional.AssuntosTratadosDeliberados: the text of a meeting's minutes, one piece per row.

Namespace Relatorios.Profissional.AssuntosTratadosDeliberados

    Public Class Formula

        Public Property AssuntosTratadosActa As String
    End Class

End Namespace
