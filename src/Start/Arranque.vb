' The start: does what the host that ran this module did for each request (an HttpContext with
' Application and Session state on the UI thread), then runs the module.
Imports System.Web
Imports System.Web.SessionState

Public Module Arranque

    ''' <summary>Gives the calling thread the HttpContext, Application and Session that the host gave each request.</summary>
    Public Sub CriaContexto()
        Dim ctx As New HttpContext(New HttpRequest("", "http://localhost/", ""), New HttpResponse(New IO.StringWriter()))
        Dim sessao As New HttpSessionStateContainer(Guid.NewGuid().ToString("N"), New SessionStateItemCollection(), New HttpStaticObjectsCollection(),
                                                    20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        SessionStateUtility.AddHttpSessionStateToContext(ctx, sessao)
        HttpContext.Current = ctx
    End Sub

    Public Sub Main()
        CriaContexto()
    End Sub

End Module
