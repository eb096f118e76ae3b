Imports System.Web

Namespace InovarMais.Core.Web.Sessions

    ''' <summary>
    ''' The identity of the current user session: the id of the request's session state when there
    ''' is one, else one id for the whole process (a desktop run has a single session).
    ''' </summary>
    Public Module SessionIdentity

        Private ReadOnly _ProcessSessionId As String = Guid.NewGuid().ToString("N")

        Public Function CurrentSessionId() As String
            Dim ctx = HttpContext.Current
            If ctx IsNot Nothing AndAlso ctx.Session IsNot Nothing Then Return ctx.Session.SessionID
            Return _ProcessSessionId
        End Function

    End Module

End Namespace
