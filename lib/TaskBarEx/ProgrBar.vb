Imports Gizmox.WebGUI.Forms

Namespace TaskBar

    ''' <summary>
    ''' Value carries the number given to ReportProgress before clamping, so listeners may get a
    ''' value outside the bar's range: with a bar of 0 to 100, ReportProgress(130, ...) shows 100
    ''' but passes 130.
    ''' </summary>
    Public Class MProgressValueEventArgs
        Inherits EventArgs

        Public Property Value As Integer
        Public Property Text As String

        Public Sub New(value As Integer, text As String)
            Me.Value = value
            Me.Text = text
        End Sub
    End Class

    ''' <summary>
    ''' Raised only when ReportProgress receives data that is not Nothing.
    ''' </summary>
    Public Class MDataReceivedEventArgs
        Inherits EventArgs

        Public Property Data As Object

        Public Sub New(data As Object)
            Me.Data = data
        End Sub
    End Class

    ''' <summary>
    ''' A progress window that runs one task and tells its listeners each step
    ''' (ProgressBarValueChanged), each piece of data the task sends (DataReceived) and the end
    ''' (Terminou). The name identifies the run.
    ''' </summary>
    Public Class ProgrBar
        Inherits Form

        Private ReadOnly _bar As New ProgressBar()
        Private ReadOnly _texto As New Label()

        ''' <summary>
        ''' Raised from a Finally block, so listeners hear it even when the task throws; the
        ''' exception still propagates after they run.
        ''' </summary>
        Public Event Terminou()
        Public Event ProgressBarValueChanged(sender As Object, e As MProgressValueEventArgs)
        Public Event DataReceived(sender As Object, e As MDataReceivedEventArgs)

        Public ReadOnly Property Nome As String
        Public ReadOnly Property Mostrar As Boolean
        Public ReadOnly Property FecharAoTerminar As Boolean

        Public Sub New(nome As String, mostrar As Boolean, fecharAoTerminar As Boolean)
            Me.Nome = nome
            Me.Mostrar = mostrar
            Me.FecharAoTerminar = fecharAoTerminar
            Me.Width = 420
            Me.Height = 120
            _bar.SetBounds(12, 12, 380, 24)
            _texto.SetBounds(12, 44, 380, 40)
            Me.Controls.Add(_bar)
            Me.Controls.Add(_texto)
        End Sub

        Public Sub SetTitle(titulo As String)
            Me.Text = titulo
        End Sub

        Public Sub SetMinMaxProgressBar(minimo As Integer, maximo As Integer)
            _bar.Minimum = minimo
            ' Maximum is never set below Minimum: SetMinMaxProgressBar(5, 2) gives a range of 5 to
            ' 5 with the bar at 5.
            _bar.Maximum = Math.Max(minimo, maximo)
            _bar.Value = minimo
        End Sub

        ''' <summary>Shows the step and passes it, and any data, to the listeners.</summary>
        Public Sub ReportProgress(valor As Integer, dados As Object, texto As String)
            ' Clamping keeps the bar's Value inside its bounds: with a range of 0 to 10, a value
            ' of -3 shows 0 and a value of 12 shows 10.
            _bar.Value = Math.Min(_bar.Maximum, Math.Max(_bar.Minimum, valor))
            _texto.Text = texto
            RaiseEvent ProgressBarValueChanged(Me, New MProgressValueEventArgs(valor, texto))
            If dados IsNot Nothing Then RaiseEvent DataReceived(Me, New MDataReceivedEventArgs(dados))
            ' Lets pending window messages run between steps, and only when the window is meant to
            ' be shown.
            If Mostrar Then System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>Runs the task to its end, then raises Terminou.</summary>
        Public Sub RunTask(tarefa As Action)
            ' The task runs on the calling thread, so RunTask returns only after the task and
            ' Terminou have finished.
            If Mostrar AndAlso Not Me.Visible Then Me.Show()
            Try
                tarefa()
            Finally
                ' Closing happens before Terminou is raised, so listeners find the window already
                ' closed.
                If FecharAoTerminar AndAlso Me.Visible Then Me.Close()
                RaiseEvent Terminou()
            End Try
        End Sub

        Public Sub CloseAndDispose()
            ' Close runs only on a visible window; Dispose always runs.
            If Me.Visible Then Me.Close()
            Me.Dispose()
        End Sub

    End Class

End Namespace
