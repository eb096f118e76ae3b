' Stand-in for the school canteen's SIGE server (outside software that is not here): a small HTTP
' server on this machine that keeps the meal tickets (senhas) it is given and answers the one query
' the program makes of it, GET senhas?data=yyyy-MM-dd, with the tickets of that day as a JSON list
' of {Processo, Data, Consumo} (Consumo: the hour the meal was taken, null when it was not).
Imports System.Net
Imports System.Net.Sockets

Namespace Sige3Cantina

    ''' <summary>A meal ticket: the student's process number, its day and the hour it was used (Nothing when not used).</summary>
    Public Class Senha
        Public Property Processo As Integer
        Public Property Data As Date
        Public Property Consumo As String
    End Class

    ''' <summary>The canteen server: listens on 127.0.0.1 on a free port (Url) until disposed.</summary>
    Public Class ServidorCantina
        Implements IDisposable

        Private ReadOnly _escuta As New HttpListener
        Public ReadOnly Property Senhas As New List(Of Senha)
        Public ReadOnly Property Url As String

        Public Sub New()
            Dim livre As New TcpListener(IPAddress.Loopback, 0)
            livre.Start()
            Dim porta = DirectCast(livre.LocalEndpoint, IPEndPoint).Port
            livre.Stop()
            Url = $"http://127.0.0.1:{porta}/"
            _escuta.Prefixes.Add(Url)
            _escuta.Start()
            _escuta.BeginGetContext(AddressOf Atende, Nothing)
        End Sub

        Private Sub Atende(resultado As IAsyncResult)
            Dim ctx As HttpListenerContext
            Try
                ctx = _escuta.EndGetContext(resultado)
            Catch ex As Exception When TypeOf ex Is HttpListenerException OrElse TypeOf ex Is ObjectDisposedException
                Return
            End Try
            _escuta.BeginGetContext(AddressOf Atende, Nothing)
            Dim estado = 200, corpo = ""
            Dim dia As Date
            If ctx.Request.Url.AbsolutePath.TrimEnd("/"c).EndsWith("/senhas") AndAlso
               Date.TryParseExact(ctx.Request.QueryString("data"), "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dia) Then
                SyncLock Senhas
                    corpo = "[" & String.Join(",", Senhas.Where(Function(s) s.Data.Date = dia).Select(
                        Function(s) $"{{""Processo"":{s.Processo},""Data"":""{s.Data:yyyy-MM-dd}"",""Consumo"":{If(s.Consumo Is Nothing, "null", """" & s.Consumo & """")}}}")) & "]"
                End SyncLock
            Else
                estado = 404
            End If
            Dim bytes = Text.Encoding.UTF8.GetBytes(corpo)
            ctx.Response.StatusCode = estado
            ctx.Response.ContentType = "application/json"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            _escuta.Close()
        End Sub

    End Class

End Namespace
