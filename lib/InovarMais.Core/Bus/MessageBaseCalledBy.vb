Namespace InovarMais.Core.Bus

    Partial Public Class MessageBase

        Private ReadOnly _chamadoPor As New HashSet(Of String)(StringComparer.Ordinal)

        ''' <summary>
        ''' True when the handler of the identity given has already taken this message; the first
        ''' call of each identity records it and gives False, so a message delivered twice to the
        ''' same handler is acted on once.
        ''' </summary>
        Public Function AlreadyCalledBy(identity As String) As Boolean
            SyncLock _chamadoPor
                Return Not _chamadoPor.Add(If(identity, ""))
            End SyncLock
        End Function

    End Class

End Namespace
