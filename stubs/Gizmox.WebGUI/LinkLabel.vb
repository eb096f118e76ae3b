' Stand-in for the Gizmox.WebGUI web forms framework: the LinkLabel control. As in the framework it is a Label,
' whose whole text is the link: drawn underlined in the link colour, with a hand cursor, raising LinkClicked on a click.

Namespace Gizmox.WebGUI.Forms

    Public Class LinkLabel
        Inherits Label

        Private mobjLinkColor As System.Drawing.Color = System.Drawing.Color.Blue

        Public Sub New()
            MyBase.ForeColor = mobjLinkColor
            Me.Font = New System.Drawing.Font(Me.Font, System.Drawing.FontStyle.Underline)
            Me.Cursor = System.Windows.Forms.Cursors.Hand
        End Sub

        Public Event LinkClicked As LinkLabelLinkClickedEventHandler

        ''' <summary>The link is handled by the client alone; kept as given.</summary>
        Public Property ClientMode As Boolean

        Public Property LinkColor As System.Drawing.Color
            Get
                Return mobjLinkColor
            End Get
            Set(value As System.Drawing.Color)
                mobjLinkColor = value
                MyBase.ForeColor = value
            End Set
        End Property

        Protected Overrides Sub OnClick(e As EventArgs)
            MyBase.OnClick(e)
            Dim objLink As New System.Windows.Forms.LinkLabel.Link(0, If(Me.Text, "").Length)
            RaiseEvent LinkClicked(Me, New LinkLabelLinkClickedEventArgs(objLink))
        End Sub

    End Class

End Namespace
