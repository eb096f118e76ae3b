Namespace InovarMais.Core.Bus

    ''' <summary>Sends a message over the program's message bus, from code that is not a window or panel.</summary>
    Public Module Publishing

        Public Sub Publish(Of T As MessageBase)(ByVal message As T)
            MessageBus.Instance.Publish(message)
        End Sub

    End Module

End Namespace
