' Bus message carrying a System.Type alongside its source; the type is stored as given and can be
' replaced later through the public Tipo setter.
Imports InovarMais.Core.Bus

Namespace Msg
    Public Class ArmazemRefrescado
        Inherits InovarMais.Core.Bus.MessageBase

        Private _Tipo As System.Type

        Public Sub New(Source As String, t As System.Type)
            MyBase.New(Source)
            Me.Tipo = t
        End Sub

        Public Property Tipo() As System.Type
            Get
                Return _Tipo
            End Get
            Set(ByVal value As System.Type)
                _Tipo = value
            End Set
        End Property

    End Class
End Namespace
