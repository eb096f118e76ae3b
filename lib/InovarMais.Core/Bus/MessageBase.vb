Namespace InovarMais.Core.Bus

    ''' <summary>
    ''' Base of every message sent over the bus. Source names the session that sent it; only the
    ''' handlers of that session receive it.
    ''' </summary>
    Public MustInherit Class MessageBase

        Private ReadOnly _Source As String

        Protected Sub New(ByVal source As String)
            _Source = source
        End Sub

        Public ReadOnly Property Source As String
            Get
                Return _Source
            End Get
        End Property

    End Class

    Public Interface IIdentityible
        ReadOnly Property Identity As String
    End Interface

    Public Interface IHandle
        Inherits IIdentityible
    End Interface

    Public Interface IHandle(Of T As MessageBase)
        Inherits IHandle
        Sub React(ByVal message As T)
    End Interface

End Namespace
