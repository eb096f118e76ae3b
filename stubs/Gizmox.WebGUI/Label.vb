' Stand-in for the Gizmox.WebGUI web forms framework: the Label control, a thin class over its System.Windows.Forms twin.

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' Imitates the framework's label on top of the Windows Forms label. BorderStyle and FlatStyle
    ''' keep the framework value and pass a converted one to the base control, and Dock converts
    ''' both ways. BorderColor, BorderWidth and CustomTemplate are only stored and change nothing
    ''' the base control draws.
    ''' </summary>
    Public Class Label
        Inherits System.Windows.Forms.Label
        Implements Gizmox.WebGUI.Forms.Control

        Private menmBorderStyle As BorderStyle

        Public Sub New()
        End Sub

        Public Sub New(strText As String)
            Me.Text = strText
        End Sub

        ''' <summary>Name of the client-side template; kept as given.</summary>
        Public Property CustomTemplate As String

        Public Property BorderColor As BorderColor

        Public Property BorderWidth As BorderWidth

        Public Shadows Property BorderStyle As BorderStyle
            Get
                Return menmBorderStyle
            End Get
            Set(value As BorderStyle)
                menmBorderStyle = value
                MyBase.BorderStyle = ControlHelper.ToTwin(value)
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

        ''' <summary>Sized to its text with no width given, the label wraps it at its parent's right edge, as the browser's box does.</summary>
        Public Overrides Function GetPreferredSize(proposedSize As System.Drawing.Size) As System.Drawing.Size
            If Me.Parent Is Nothing OrElse proposedSize.Width > 0 Then Return MyBase.GetPreferredSize(proposedSize)
            ' With the parent's display area ending at 300 and Left at 120, the room is 180. A
            ' one-line text 400 wide is then measured against 180, and the returned width is
            ' capped at 180. A label at or past that edge still gets a room of 1.
            Dim intRoom = Math.Max(1, Me.Parent.DisplayRectangle.Right - Me.Left)
            Dim objSize = MyBase.GetPreferredSize(New System.Drawing.Size(intRoom, 0))
            Return New System.Drawing.Size(Math.Min(objSize.Width, intRoom), objSize.Height)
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

        ''' <summary>
        ''' Handlers attached through the interface go straight onto the base Click event, so they
        ''' run on a real click. Raising Control_Click itself does nothing in this stub.
        ''' </summary>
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
