Namespace InovarMais.Core.Web

    Partial Public Class UserControlBase

        Private _sessionId As String

        ''' <summary>Ties the panel to the session given (a hidden panel made by another works for that one's session).</summary>
        Public Sub SetSessionId(sessionId As String)
            _sessionId = sessionId
        End Sub

    End Class

End Namespace
