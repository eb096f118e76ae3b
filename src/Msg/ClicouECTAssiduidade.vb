' Bus message with no fields of its own beyond the source.
Imports InovarMais.Core.Bus

Namespace Msg
    Public Class ClicouECTAssiduidade
        Inherits InovarMais.Core.Bus.MessageBase

        Public Sub New(Source As String)
            MyBase.New(Source)
        End Sub

    End Class
End Namespace
