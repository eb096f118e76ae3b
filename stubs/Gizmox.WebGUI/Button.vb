' Stand-in for the Gizmox.WebGUI web forms framework: the Button control, a thin class over its System.Windows.Forms twin.

Namespace Gizmox.WebGUI.Forms

    Public Class Button
        Inherits System.Windows.Forms.Button
        Implements Gizmox.WebGUI.Forms.Control

        Private menmBorderStyle As BorderStyle

        ''' <summary>Name of the client-side template; kept as given.</summary>
        Public Property CustomTemplate As String

        ''' <summary>
        ''' Border colour, width and style are only stored: nothing here draws these borders, while
        ''' Gizmox renders them in the browser.
        ''' </summary>
        Public Property BorderColor As BorderColor

        Public Property BorderWidth As BorderWidth

        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return menmBorderStyle
            End Get
            Set(value As BorderStyle)
                menmBorderStyle = value
            End Set
        End Property

        Public ReadOnly Property IsInDesignMode As Boolean
            Get
                Return Me.DesignMode
            End Get
        End Property

        ''' <summary>The context the control runs in: the current web request.</summary>
        Public ReadOnly Property Context As Gizmox.WebGUI.Common.Interfaces.IContext
            Get
                Return VWGContext.Current
            End Get
        End Property

        ''' <summary>Handles an event sent by the client; a window gets none, so nothing is left to do.</summary>
        Protected Overridable Sub FireEvent(objEvent As Gizmox.WebGUI.Common.Interfaces.IEvent)
        End Sub

        Public Shadows Property Dock As DockStyle
            Get
                Return CType(MyBase.Dock, DockStyle)
            End Get
            Set(value As DockStyle)
                MyBase.Dock = CType(value, System.Windows.Forms.DockStyle)
            End Set
        End Property

        Protected Overrides Function CreateControlsInstance() As System.Windows.Forms.Control.ControlCollection
            Return New Gizmox.WebGUI.Forms.Control.ControlCollection(Me)
        End Function

        Private menmFlatStyle As FlatStyle = FlatStyle.Standard

        Public Shadows Property FlatStyle As FlatStyle
            Get
                Return menmFlatStyle
            End Get
            Set(value As FlatStyle)
                menmFlatStyle = value
                MyBase.FlatStyle = If(value = FlatStyle.[Default], System.Windows.Forms.FlatStyle.Standard, CType(value, System.Windows.Forms.FlatStyle))
            End Set
        End Property

        Private mblnPintando As Boolean

        ''' <summary>A caption of one word, without an image: the browser never breaks it (see OnPaint).</summary>
        Private ReadOnly Property TextoNumaLinha As Boolean
            Get
                Return Me.Image Is Nothing AndAlso Not String.IsNullOrEmpty(MyBase.Text) AndAlso MyBase.Text.IndexOfAny({" "c, ControlChars.Lf}) < 0
            End Get
        End Property

        ''' <summary>The caption; empty while Windows Forms paints a button whose caption OnPaint draws.</summary>
        Public Overrides Property Text As String
            Get
                ' Paint handlers run inside MyBase.OnPaint, so for a one-word caption without an
                ' image they read an empty Text here; in Gizmox, Text always gives the caption.
                Return If(mblnPintando AndAlso Me.TextoNumaLinha, "", MyBase.Text)
            End Get
            Set(value As String)
                MyBase.Text = value
            End Set
        End Property

        ''' <summary>While Windows Forms paints it, white text on a transparent button lies on a dark fill, also under the mouse.</summary>
        Public Overrides Property BackColor As System.Drawing.Color
            Get
                ' Paint handlers here read DimGray for a transparent button with white text,
                ' unlike Gizmox, whose BackColor gives back the colour as set.
                If mblnPintando AndAlso MyBase.BackColor.A = 0 AndAlso Me.ForeColor.ToArgb() = System.Drawing.Color.White.ToArgb() Then Return System.Drawing.Color.DimGray
                Return MyBase.BackColor
            End Get
            Set(value As System.Drawing.Color)
                MyBase.BackColor = value
            End Set
        End Property

        ''' <summary>
        ''' Paints the dark fill (Windows Forms leaves a flat button's face unpainted), then the button. As
        ''' the browser shows it, a caption of one word stays on one line inside the border (Windows Forms
        ''' would break the word): in its place when it fits, else its first characters.
        ''' </summary>
        Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
            mblnPintando = True
            If Me.BackColor = System.Drawing.Color.DimGray Then e.Graphics.Clear(Me.BackColor)
            Try
                MyBase.OnPaint(e)
            Finally
                mblnPintando = False
            End Try
            If Not Me.TextoNumaLinha Then Return
            Dim rctArea = System.Drawing.Rectangle.Inflate(Me.ClientRectangle, -2, -2)
            Dim enmFlags = System.Windows.Forms.TextFormatFlags.SingleLine Or System.Windows.Forms.TextFormatFlags.VerticalCenter Or System.Windows.Forms.TextFormatFlags.NoPadding
            If System.Windows.Forms.TextRenderer.MeasureText(e.Graphics, MyBase.Text, Me.Font, rctArea.Size, enmFlags).Width <= rctArea.Width Then
                Dim strAlinhamento = Me.TextAlign.ToString()
                enmFlags = enmFlags Or If(strAlinhamento.EndsWith("Center"), System.Windows.Forms.TextFormatFlags.HorizontalCenter, If(strAlinhamento.EndsWith("Right"), System.Windows.Forms.TextFormatFlags.Right, System.Windows.Forms.TextFormatFlags.Left))
            End If
            If Me.Enabled Then
                System.Windows.Forms.TextRenderer.DrawText(e.Graphics, MyBase.Text, Me.Font, rctArea, Me.ForeColor, enmFlags)
            Else
                System.Windows.Forms.ControlPaint.DrawStringDisabled(e.Graphics, MyBase.Text, Me.Font, Me.BackColor, rctArea, enmFlags)
            End If
        End Sub

        ''' <summary>
        ''' These are only stored: nothing here runs the client action, applies the custom style or
        ''' plays the visual effect, as Gizmox does in the browser.
        ''' </summary>
        Public Property ClientAction As RegisteredClientAction

        Public Property CustomStyle As String

        Public Property VisualEffect As Gizmox.WebGUI.Forms.VisualEffects.VisualEffect

        Private Property Control_Text As String Implements Gizmox.WebGUI.Forms.Control.Text
            Get
                Return Me.Text
            End Get
            Set(value As String)
                Me.Text = value
            End Set
        End Property

        Private Property Control_Visible As Boolean Implements Gizmox.WebGUI.Forms.Control.Visible
            Get
                Return Me.Visible
            End Get
            Set(value As Boolean)
                Me.Visible = value
            End Set
        End Property

        Private Property Control_Enabled As Boolean Implements Gizmox.WebGUI.Forms.Control.Enabled
            Get
                Return Me.Enabled
            End Get
            Set(value As Boolean)
                Me.Enabled = value
            End Set
        End Property

        Private Property Control_Tag As Object Implements Gizmox.WebGUI.Forms.Control.Tag
            Get
                Return Me.Tag
            End Get
            Set(value As Object)
                Me.Tag = value
            End Set
        End Property

        Private Property Control_Width As Integer Implements Gizmox.WebGUI.Forms.Control.Width
            Get
                Return Me.Width
            End Get
            Set(value As Integer)
                Me.Width = value
            End Set
        End Property

        Private Property Control_Height As Integer Implements Gizmox.WebGUI.Forms.Control.Height
            Get
                Return Me.Height
            End Get
            Set(value As Integer)
                Me.Height = value
            End Set
        End Property

        Private Property Control_Dock As DockStyle Implements Gizmox.WebGUI.Forms.Control.Dock
            Get
                Return Me.Dock
            End Get
            Set(value As DockStyle)
                Me.Dock = value
            End Set
        End Property

        Private Property Control_Font As System.Drawing.Font Implements Gizmox.WebGUI.Forms.Control.Font
            Get
                Return Me.Font
            End Get
            Set(value As System.Drawing.Font)
                Me.Font = value
            End Set
        End Property

        Private Property Control_Cursor As System.Windows.Forms.Cursor Implements Gizmox.WebGUI.Forms.Control.Cursor
            Get
                Return Me.Cursor
            End Get
            Set(value As System.Windows.Forms.Cursor)
                Me.Cursor = value
            End Set
        End Property

        Private ReadOnly Property Control_Parent As System.Windows.Forms.Control Implements Gizmox.WebGUI.Forms.Control.Parent
            Get
                Return Me.Parent
            End Get
        End Property

        Private ReadOnly Property Control_Controls As Control.ControlCollection Implements Gizmox.WebGUI.Forms.Control.Controls
            Get
                Return TryCast(CObj(Me.Controls), Gizmox.WebGUI.Forms.Control.ControlCollection)
            End Get
        End Property

        Private ReadOnly Property Control_HasChildren As Boolean Implements Gizmox.WebGUI.Forms.Control.HasChildren
            Get
                Return ControlHelper.HasOwnChildren(Me)
            End Get
        End Property

        Private Property Control_CustomTemplate As String Implements Gizmox.WebGUI.Forms.Control.CustomTemplate
            Get
                Return Me.CustomTemplate
            End Get
            Set(value As String)
                Me.CustomTemplate = value
            End Set
        End Property

        Private Custom Event Control_Click As EventHandler Implements Gizmox.WebGUI.Forms.Control.Click
            AddHandler(value As EventHandler)
                AddHandler Me.Click, value
            End AddHandler
            RemoveHandler(value As EventHandler)
                RemoveHandler Me.Click, value
            End RemoveHandler
            RaiseEvent(sender As Object, e As EventArgs)
            End RaiseEvent
        End Event

        Private ReadOnly Property Control_Context As Gizmox.WebGUI.Common.Interfaces.IContext Implements Gizmox.WebGUI.Forms.Control.Context
            Get
                Return Me.Context
            End Get
        End Property

        Private Sub Control_BringToFront() Implements Gizmox.WebGUI.Forms.Control.BringToFront
            Me.BringToFront()
        End Sub

    End Class

End Namespace
