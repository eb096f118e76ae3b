' The start: does what the host that ran this module did (an HttpContext with Application and
' Session state on the UI thread, the signed-in user), runs the module's own loading and opens the
' main window.
Imports System.Configuration
Imports System.Web
Imports System.Web.SessionState

Public Module Arranque

    ''' <summary>Gives the calling thread the HttpContext, Application and Session that the host gave each request.</summary>
    Public Sub CriaContexto()
        ' Under Mono, the first HttpContext makes System.Web take over the configuration system,
        ' which then looks for a web site's configuration and fails outside a web server; the
        ' program's own settings file stays in charge, as it did for the host.
        Dim sistemaConfiguracao = GetType(ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.Static Or Reflection.BindingFlags.NonPublic)
        Dim configuracao = sistemaConfiguracao?.GetValue(Nothing)
        ' The web server gave the site its folder and its root as the application's paths, and each
        ' request came through it: Server.MapPath and the temporary files go to the site's folder.
        AppDomain.CurrentDomain.SetData(".appPath", PastaSite())
        AppDomain.CurrentDomain.SetData(".appVPath", "/")
        Dim ctx As New HttpContext(New Hosting.SimpleWorkerRequest("", "", New IO.StringWriter()))
        Dim sessao As New HttpSessionStateContainer(Guid.NewGuid().ToString("N"), New SessionStateItemCollection(), New HttpStaticObjectsCollection(),
                                                    20, True, HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        SessionStateUtility.AddHttpSessionStateToContext(ctx, sessao)
        sistemaConfiguracao?.SetValue(Nothing, configuracao)
        ' The membership and role providers read their settings once, as at the host's start.
        Dim membros = Security.Membership.Provider
        If Security.Roles.Enabled Then
            Dim papeis = Security.Roles.Provider
        End If
        HttpContext.Current = ctx
        ' Mono keeps HttpContext.Current in the thread's call context under "c", in its illogical part;
        ' work posted to the UI thread (BeginInvoke, its synchronization context) runs in a copy of the
        ' caller's context that holds only the logical part. Kept there too, the request's context
        ' reaches the code that the forms run later on the UI thread, as each request had it on the host.
        Runtime.Remoting.Messaging.CallContext.LogicalSetData("c", ctx)
        ' The host's web site ran in Portuguese: the code writes and reads dates as dd-MM-yyyy.
        Threading.Thread.CurrentThread.CurrentCulture = System.Globalization.CultureInfo.GetCultureInfo("pt-PT")
        ' The fonts that the host's Windows gave PDFsharp, for the files the module draws itself.
        Telerik.Reporting.Processing.DocumentWriter.EnsureFontResolver()
    End Sub

    ''' <summary>The web site's folder (setting PastaSite, from the program's folder): the files the site held that the module reads.</summary>
    Public Function PastaSite() As String
        Return IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, ConfigurationManager.AppSettings("PastaSite"))) & IO.Path.DirectorySeparatorChar
    End Function

    ''' <summary>Signs in the user that the settings name, as the host did (it checked the password).</summary>
    Public Sub EntraUtilizador()
        Dim utilizador = SessionHelper.GetFromSession().User
        utilizador.Username = ConfigurationManager.AppSettings("Utilizador")
        ' Then the user picked the profile to work in (what E_Administrador and the others read): the first role.
        utilizador.PerfilSelecionado = Security.Roles.GetRolesForUser(utilizador.Username).FirstOrDefault()?.ToUpper()
    End Sub

    ''' <summary>The host's part of a request, then the module's own loading.</summary>
    Public Sub Carrega()
        CriaContexto()
        EntraUtilizador()
        ApplicationHelper.GetFromApplication()
        Vars.Variaveis.CarregaSessionHelper()
    End Sub

    ''' <summary>
    ''' The host showed a request's error to the user and the session went on: an error that a
    ''' window's event (a report button's click) leaves on the UI thread shows in the module's
    ''' message box, and the windows stay open.
    ''' </summary>
    Public Sub TrataErros()
        RemoveHandler System.Windows.Forms.Application.ThreadException, AddressOf MostraErro
        AddHandler System.Windows.Forms.Application.ThreadException, AddressOf MostraErro
    End Sub

    Public Sub MostraErro(sender As Object, e As Threading.ThreadExceptionEventArgs)
        MyMsg.W(e.Exception.ToString(), "ERRO", Nothing, 640, 420)
    End Sub

    <STAThread>
    Public Sub Main()
        System.Windows.Forms.Application.EnableVisualStyles()
        TrataErros()
        Carrega()
        System.Windows.Forms.Application.Run(New JanelaPrincipal())
    End Sub

End Module
