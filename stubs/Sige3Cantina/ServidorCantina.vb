' Stand-in for the school canteen's SIGE server (outside software that is not here): a small HTTP
' server on this machine that answers the one query the program makes of it, GET
' senhas?data=yyyy-MM-dd, with the meal tickets (senhas) of that day as a JSON list of
' {Processo, Data, Consumo} (Consumo: the hour the meal was taken, null when it was not). It keeps
' the tickets in a plain file, one a line: process number;day (yyyy-MM-dd);hour used (empty when
' not used), read at each request, so an edit applies at once.
Imports System.Net

Namespace Sige3Cantina

    ''' <summary>The canteen server: listens at the address given (http://host:port/) until disposed, answering from the tickets file given.</summary>
    Public Class ServidorCantina
        Implements IDisposable

        Private ReadOnly _escuta As New HttpListener
        Private ReadOnly _senhas As String

        ''' <summary>Run by stubs/Sige3Cantina/start.sh: the address and the tickets file; serves until the process ends.</summary>
        Public Shared Sub Main(args As String())
            Using New ServidorCantina(args(0), args(1))
                Console.WriteLine($"SIGE (cantina) em {args(0)}, senhas de {args(1)}")
                Threading.Thread.Sleep(Threading.Timeout.Infinite)
            End Using
        End Sub

        Public Sub New(url As String, senhas As String)
            _senhas = senhas
            _escuta.Prefixes.Add(url)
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
                Dim senhas = From linha In IO.File.ReadAllLines(_senhas) Select campos = linha.Split(";"c).Select(Function(c) c.Trim()).ToArray()
                             Where campos.Length > 1 AndAlso campos(1) = dia.ToString("yyyy-MM-dd")
                corpo = "[" & String.Join(",", senhas.Select(
                    Function(s) $"{{""Processo"":{s(0)},""Data"":""{s(1)}"",""Consumo"":{If(s.Length < 3 OrElse s(2) = "", "null", """" & s(2) & """")}}}")) & "]"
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
