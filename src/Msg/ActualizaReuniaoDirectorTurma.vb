' Bus message that carries nothing besides the source string given to MessageBase.
Imports InovarMais.Core.Bus

Namespace Msg
    Public Class ActualizaReuniaoDirectorTurma
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class
End Namespace
