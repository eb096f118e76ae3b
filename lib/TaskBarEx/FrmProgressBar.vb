Imports Gizmox.WebGUI.Forms

Namespace TaskBarEx

    ''' <summary>
    ''' A window with a progress bar that runs one task: RunTask runs it, the task reports its steps
    ''' through ReportProgress (bar value and text), and when it ends the callback given to
    ''' Terminou runs. The name identifies the run.
    ''' </summary>
    Public Class FrmProgressBar
        Inherits Form

        Private ReadOnly _bar As New ProgressBar()
        Private ReadOnly _texto As New Label()
        Private _aoTerminar As Action

        Public ReadOnly Property Nome As String
        Public ReadOnly Property Mostrar As Boolean

        Public Sub New(nome As String, mostrar As Boolean)
            Me.Nome = nome
            Me.Mostrar = mostrar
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
            _bar.Maximum = Math.Max(minimo, maximo)
            _bar.Value = minimo
        End Sub

        ''' <summary>The work to run once the task has ended.</summary>
        Public Sub Terminou(aoTerminar As Action)
            _aoTerminar = aoTerminar
        End Sub

        ''' <summary>Shows the step: the bar's value (kept within its bounds) and the text.</summary>
        Public Sub ReportProgress(valor As Integer, dados As Object, texto As String)
            _bar.Value = Math.Min(_bar.Maximum, Math.Max(_bar.Minimum, valor))
            _texto.Text = texto
            If Mostrar Then System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>Runs the task to its end, then the work given to Terminou.</summary>
        Public Sub RunTask(tarefa As Action)
            If Mostrar AndAlso Not Me.Visible Then Me.Show()
            Try
                tarefa()
            Finally
                If _aoTerminar IsNot Nothing Then _aoTerminar()
            End Try
        End Sub

        Public Sub CloseAndDispose()
            If Me.Visible Then Me.Close()
            Me.Dispose()
        End Sub

    End Class

End Namespace
