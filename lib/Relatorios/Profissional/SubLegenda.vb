' Layout family Relatorios.Profissional.SubLegenda: the report view and the data types its callers fill.

Namespace Relatorios.Profissional.SubLegenda

    Public Class Legenda

        Public Property Descricao As String
        Public Property Id As Object

        Public Sub New()
        End Sub

        Public Sub New(id As Object, descricao As String)
            Me.Id = id
            Me.Descricao = descricao
        End Sub
    End Class

End Namespace
