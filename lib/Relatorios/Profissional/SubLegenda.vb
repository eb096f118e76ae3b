' Layout family Relatorios.Profissional.SubLegenda: the report view and the data types its callers fill.

Namespace Relatorios.Profissional.SubLegenda

    Public Class Legenda

        Public Sub New()
        End Sub

        Public Sub New(id As Object, descricao As Object)
        End Sub
    End Class

End Namespace
