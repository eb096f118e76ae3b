' Bus message with no data of its own. It carries only the source string given to MessageBase.
Imports InovarMais.Core.Bus
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Namespace Msg

    Public Class RemoveuActividadeNaoLectiva
        Inherits MessageBase
        Public Sub New(ByVal source As String)
            MyBase.New(source)
        End Sub
    End Class

End Namespace
