' A countdown form that shows elapsed time on a progress bar and blocks closing until the
' countdown ends or is cancelled. StartCountDown arms a one-second timer. Each tick advances the
' bar by 1000 until it reaches the maximum. Both the timeout and the cancel path close and dispose
' the form, then raise their event, then detach all subscribers.
Imports InovarMais.Core.Web

Public Class MyTimerBox
    Inherits FormBase

    Public Event TimeOver()
    Public Event Cancelou()

    Const timerInterval As Integer = 1000
    Private _duration As Integer
    Private canClose As Boolean

    Public Sub New()
        InitializeComponent()
    End Sub


    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property _TituloMensagem As String
        Set(value As String)
            ' The title is shown in upper case.
            Text = value.ToUpper()
        End Set
    End Property

    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property _MostraBotaoFechar As Boolean
        Set(value As Boolean)
            ' Setting this to True lets the user close the form before the countdown ends.
            Me.canClose = value
        End Set
    End Property

    Public Sub StartCountDown(Optional duration As Integer = 30)
        If (duration <= 0) Then
            duration = 30
        End If

        ' The duration is given in seconds and stored in the bar's units: 5 becomes 5000. Values
        ' of zero or less fall back to 30.
        _duration = duration * timerInterval
        tmCountDown.Interval = timerInterval

        pbTimer.Minimum = 0
        pbTimer.Maximum = _duration

        tmCountDown.Enabled = True
    End Sub

    Private Sub btCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btCancelar.Click
        tmCountDown.Enabled = False
        canClose = True
        Close()
        Dispose()
        RaiseEvent Cancelou()

        DisposeHandlers()
    End Sub

    Private Sub DisposeHandlers()
        If (Not TimeOverEvent Is Nothing) Then
            For Each item In TimeOverEvent.GetInvocationList()
                RemoveHandler Me.TimeOver, CType(item, TimeOverEventHandler)
            Next
        End If

        If Not CancelouEvent Is Nothing Then
            For Each item In CancelouEvent.GetInvocationList()
                RemoveHandler Cancelou, CType(item, CancelouEventHandler)
            Next
        End If

    End Sub

    Private Sub tmCountDown_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmCountDown.Tick
        ' With a duration of 5, five ticks bring the value to 5000, and the sixth tick ends the
        ' countdown, so about six seconds pass.
        If (pbTimer.Value < _duration) Then
            pbTimer.Value += timerInterval
        Else
            tmCountDown.Enabled = False
            btCancelar.Enabled = False
            canClose = True
            Close()
            Dispose()
            ' The event is raised after Dispose, so handlers run once the form is already closed.
            RaiseEvent TimeOver()

            DisposeHandlers()
        End If
    End Sub

    Private Sub MyTimerBox_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The form cannot be closed until canClose is set by either end path or by
        ' _MostraBotaoFechar.
        If Not canClose Then
            e.Cancel = True
        End If
    End Sub
End Class
