' Layout family Relatorios.Profissional.SubConsentimentos: the report view and the data types its callers fill.

Namespace Relatorios.Profissional.SubConsentimentos

    Public Class Consentimento

        Public Property Assinalado As Boolean
        Public Property Descricao As String

        Public Sub New()
        End Sub

        Public Sub New(descricao As String, assinalado As Boolean)
            Me.Descricao = descricao
            Me.Assinalado = assinalado
        End Sub
    End Class

End Namespace
