Namespace InovarMais.Core.Shared

    ''' <summary>
    ''' A legend window: shows a text to the user until closed, or, with a life time, until that
    ''' time has passed.
    ''' </summary>
    Public Class JLegenda
        Inherits Gizmox.WebGUI.Forms.Form

        ''' <summary>How long the legend stays open by itself; None keeps it until the user closes it.</summary>
        Public Enum Time
            None = 0
            [Short] = 3
            Medium = 6
            [Long] = 12
        End Enum

        Private ReadOnly _Text As New Gizmox.WebGUI.Forms.TextBox()
        Private ReadOnly _Close As New Gizmox.WebGUI.Forms.Button()
        Private ReadOnly _Timer As New System.Windows.Forms.Timer()
        Private _LifeTime As Time = Time.None

        Public Sub New()
            Me.Text = "Legenda"
            Me.Width = 520
            Me.Height = 360
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            _Text.Multiline = True
            _Text.ReadOnly = True
            _Text.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            _Text.Dock = System.Windows.Forms.DockStyle.Fill
            _Close.Text = "Fechar"
            _Close.Dock = System.Windows.Forms.DockStyle.Bottom
            AddHandler _Close.Click, Sub(s, e) Close()
            AddHandler _Timer.Tick, Sub(s, e)
                                        _Timer.Stop()
                                        Close()
                                    End Sub
            Controls.Add(_Text)
            Controls.Add(_Close)
        End Sub

        ''' <summary>The text shown and how long the legend stays open by itself.</summary>
        Public Sub SetMessage(ByVal body As String, ByVal lifeTime As Time)
            _Text.Text = If(body, "").Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)
            _Timer.Stop()
            _LifeTime = lifeTime
            If lifeTime <> Time.None Then _Timer.Interval = CInt(lifeTime) * 1000
        End Sub

        ''' <summary>Shows the legend and waits until it is closed.</summary>
        Public Sub ShowPopup()
            If _LifeTime <> Time.None Then _Timer.Start()
            ShowDialog()
        End Sub

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then _Timer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

    End Class

End Namespace
