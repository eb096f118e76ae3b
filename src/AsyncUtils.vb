' Provides two ways to run work away from the main flow. ASyncTask adapts the base async task with
' a 300-second default timeout, the calling thread's UI culture and a popup for showing messages.
' ASilenceSyncTask runs a delegate on a new thread while a UI timer polls a completion flag every
' 5 seconds. On the first tick after the work finishes, it passes the result, or Nothing after an
' exception, to the follow-up action.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common

Public Class ASyncTask
    Inherits InovarMais.Core.Web.ASyncTask


    ''' <summary>
    ''' Default timeout in seconds, used by the constructors that don't take one.
    ''' </summary>
    Const TIME_OUT As Integer = 300


    Public Sub New(Optional ByVal timeOutSeconds As Integer = TIME_OUT, Optional ByVal warning As String = "", Optional uiCulture As System.Globalization.CultureInfo = Nothing)
        ' When no culture is given, the UI culture of the constructing thread is captured here and
        ' used instead.
        MyBase.New(timeOutSeconds, warning, If(uiCulture Is Nothing, Threading.Thread.CurrentThread.CurrentUICulture, uiCulture))
    End Sub

    Public Sub New(ByVal warning As String)
        MyBase.New(TIME_OUT, warning, Threading.Thread.CurrentThread.CurrentUICulture)
    End Sub

    Public Sub New(ByVal uiCulture As System.Globalization.CultureInfo)
        MyBase.New(TIME_OUT, "", uiCulture)
    End Sub

    Public Sub New(ByVal timeOutSeconds As Integer, uiCulture As System.Globalization.CultureInfo)
        MyBase.New(timeOutSeconds, "", uiCulture)
    End Sub

    Public Overrides Sub ShowMessage(ByVal msg As String)
        UtilsNewLayout.ShowStackTracePopUp(msg)
    End Sub

End Class

''' <summary>
''' A run's state lives in instance fields, so calling Run again resets taskFinished, result and
''' followUp, which any earlier run on the same instance also uses.
''' </summary>
Public Class ASilenceSyncTask
    Private taskFinished As Boolean
    Private result As Object
    Private followUp As Action(Of Object)


    Public Sub Run(longRunningTask As Funct, ByVal args As Object, followUpAction As Action(Of Object))
        Me.taskFinished = False
        Me.result = Nothing

        Me.followUp = followUpAction

        ' The lambda takes TaskArgs so the thread can be started with a single argument; the
        ' structure carries the delegate and its parameters together.
        Dim t As New System.Threading.Thread(Sub(a As TaskArgs) RunLongTask(a))
        Dim timer As New Timer

        timer.Interval = 5000
        timer.Enabled = True

        t.Start(New TaskArgs With {.LongRunnigTask = longRunningTask, .Params = args})

        AddHandler timer.Tick, AddressOf RunAfter

    End Sub

    Private Sub RunLongTask(taskArguments As TaskArgs)
        Try
            result = taskArguments.LongRunnigTask(taskArguments.Params)
        Catch ex As Exception
            result = Nothing
        Finally
            taskFinished = True
        End Try
    End Sub

    Private Structure TaskArgs
        Public Property LongRunnigTask As Funct
        Public Property Params As Object
    End Structure

    Public Delegate Function Funct(args As Object) As Object


    Public Sub Run(longRunningTask As FunctNoParams, followUpAction As Action(Of Object))
        Me.taskFinished = False
        Me.result = Nothing

        Me.followUp = followUpAction

        Dim t As New Threading.Thread(Sub(a As FunctNoParams) RunLongTaskWithouParams(a))
        Dim timer As New Timer

        timer.Interval = 5000
        timer.Enabled = True

        t.Start(longRunningTask)

        AddHandler timer.Tick, AddressOf RunAfter

    End Sub

    Private Sub RunLongTaskWithouParams(task As FunctNoParams)
        Try
            Me.result = task()
        Catch ex As Exception
            Me.result = Nothing
        Finally
            Me.taskFinished = True
        End Try
    End Sub

    Public Delegate Function FunctNoParams() As Object
    ''' <summary>
    ''' Ticks do nothing until the worker sets taskFinished. The timer is then unhooked and disposed
    ''' before followUp runs, so the follow-up is called at most once per timer.
    ''' </summary>
    Private Sub RunAfter(ByVal sender As Object, ByVal e As System.EventArgs)
        If Me.taskFinished Then
            Dim tTimer As Timer = DirectCast(sender, Timer)
            RemoveHandler tTimer.Tick, AddressOf RunAfter
            tTimer.Dispose()
            If followUp IsNot Nothing Then
                followUp(result)
            End If
        End If
    End Sub


End Class
