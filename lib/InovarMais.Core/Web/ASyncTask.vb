Imports System.Globalization
Imports System.Threading
Imports System.Web

Namespace InovarMais.Core.Web

    ''' <summary>
    ''' Runs a long piece of work away from the UI thread and then runs the follow-up back on the UI
    ''' thread. The worker gets the caller's request context and UI culture. A failure of the work is
    ''' shown through ShowMessage instead of the follow-up; when the work outlasts the time-out the
    ''' warning (or a default text) is shown once. Without a UI message loop the work and the follow-up
    ''' run in turn on the calling thread.
    ''' </summary>
    Public Class ASyncTask

        Private ReadOnly _TimeOutSeconds As Integer
        Private ReadOnly _Warning As String
        Private ReadOnly _UICulture As CultureInfo

        Public Sub New(ByVal timeOutSeconds As Integer, ByVal warning As String, ByVal uiCulture As CultureInfo)
            _TimeOutSeconds = timeOutSeconds
            _Warning = warning
            _UICulture = If(uiCulture, Thread.CurrentThread.CurrentUICulture)
        End Sub

        ''' <summary>Shows a message to the user; the program's task class says how.</summary>
        Public Overridable Sub ShowMessage(ByVal msg As String)
            Trace.WriteLine(msg)
        End Sub

        Public Sub Run(ByVal work As Action, ByVal followUp As Action)
            Start(work, followUp)
        End Sub

        Public Sub Run(ByVal work As Action(Of Object), ByVal args As Object, ByVal followUp As Action)
            Start(Sub() work(args), followUp)
        End Sub

        Public Sub Run(ByVal work As Action(Of Object), ByVal args As Object, ByVal followUp As Action(Of Object), ByVal followUpArgs As Object)
            Start(Sub() work(args), If(followUp Is Nothing, Nothing, New Action(Sub() followUp(followUpArgs))))
        End Sub

        Private Sub Start(ByVal work As Action, ByVal followUp As Action)
            Dim ui As SynchronizationContext = SynchronizationContext.Current
            If Not TypeOf ui Is System.Windows.Forms.WindowsFormsSynchronizationContext Then
                RunInline(work, followUp)
                Return
            End If

            ' Mono's WindowsFormsSynchronizationContext posts to the thread that first made one, not
            ' necessarily this one: the follow-up goes back through a control made on this thread.
            Dim back As New System.Windows.Forms.Control()
            back.CreateControl()
            Dim post = Sub(d As Action) back.BeginInvoke(d)

            Dim context As HttpContext = HttpContext.Current
            Dim culture As CultureInfo = Thread.CurrentThread.CurrentCulture
            Dim finished As New ManualResetEvent(False)

            Dim worker As New Thread(
                Sub()
                    HttpContext.Current = context
                    Thread.CurrentThread.CurrentCulture = culture
                    Thread.CurrentThread.CurrentUICulture = _UICulture
                    Dim failure As Exception = Nothing
                    Try
                        If work IsNot Nothing Then work()
                    Catch ex As Exception
                        failure = ex
                    End Try
                    finished.Set()
                    post(Sub()
                             HttpContext.Current = context
                             back.Dispose()
                             Try
                                 If failure IsNot Nothing Then
                                     ShowMessage(failure.ToString())
                                 ElseIf followUp IsNot Nothing Then
                                     followUp()
                                 End If
                             Catch ex As Exception
                                 ' Mono keeps the failure of a delegate run by BeginInvoke for an EndInvoke that nobody
                                 ' calls; the host's message loop raised it as the UI thread's error.
                                 System.Windows.Forms.Application.OnThreadException(ex)
                             End Try
                         End Sub)
                End Sub)
            worker.IsBackground = True
            worker.CurrentUICulture = _UICulture
            worker.Start()

            If _TimeOutSeconds > 0 Then
                ThreadPool.RegisterWaitForSingleObject(finished,
                    Sub(state, timedOut)
                        If timedOut AndAlso Not back.IsDisposed Then post(Sub() ShowMessage(TimeOutText()))
                    End Sub, Nothing, TimeSpan.FromSeconds(_TimeOutSeconds), True)
            End If
        End Sub

        Private Sub RunInline(ByVal work As Action, ByVal followUp As Action)
            Dim previous As CultureInfo = Thread.CurrentThread.CurrentUICulture
            Dim watch = Stopwatch.StartNew()
            Try
                Thread.CurrentThread.CurrentUICulture = _UICulture
                If work IsNot Nothing Then work()
            Catch ex As Exception
                ShowMessage(ex.ToString())
                Return
            Finally
                Thread.CurrentThread.CurrentUICulture = previous
            End Try
            If _TimeOutSeconds > 0 AndAlso watch.Elapsed.TotalSeconds > _TimeOutSeconds Then ShowMessage(TimeOutText())
            If followUp IsNot Nothing Then followUp()
        End Sub

        Private Function TimeOutText() As String
            If Not String.IsNullOrWhiteSpace(_Warning) Then Return _Warning
            Return String.Format("A tarefa excedeu o tempo limite de {0} segundos.", _TimeOutSeconds)
        End Function

    End Class

End Namespace
