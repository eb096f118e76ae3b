' Bus message with no payload beyond its source string.
Namespace Msg.MenuCursoProfissional

Public Class ApagouCurso
    Inherits InovarMais.Core.Bus.MessageBase

    Public Sub New(Source As String)
        MyBase.New(Source)
    End Sub
End Class

End Namespace
