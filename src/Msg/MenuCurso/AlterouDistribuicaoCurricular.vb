' Bus message with no data besides the source passed to MessageBase.
Namespace Msg.MenuCurso
Public Class AlterouDistribuicaoCurricular
    Inherits InovarMais.Core.Bus.MessageBase
    Public Sub New(source As String)
        MyBase.New(Source)
    End Sub
End Class
End Namespace
