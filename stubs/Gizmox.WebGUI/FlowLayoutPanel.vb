' Stand-in for the Gizmox.WebGUI web forms framework: the FlowLayoutPanel control, a thin class over its System.Windows.Forms twin.

Namespace Gizmox.WebGUI.Forms

    Public Class FlowLayoutPanel
        Inherits System.Windows.Forms.FlowLayoutPanel
        Implements Gizmox.WebGUI.Forms.Control

        Private menmBorderStyle As BorderStyle

        ''' <summary>Name of the client-side template; kept as given.</summary>
        Public Property CustomTemplate As String

        ''' <summary>
        ''' In this stub the value is only stored and nothing draws with it, while the framework
        ''' renders the panel's border in this color in the browser.
        ''' </summary>
        Public Property BorderColor As BorderColor

        ''' <summary>
        ''' In this stub the value is only stored, while the framework gives the drawn border this
        ''' width.
        ''' </summary>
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
                ' The browser lays the panel out as a flow box: docked at the top or bottom, it is as tall as its content flows.
                MyBase.AutoSize = value = DockStyle.Top OrElse value = DockStyle.Bottom
            End Set
        End Property

        ''' <summary>Sized to its content, the panel keeps within the room its parent leaves beside the other docked controls; past that it scrolls.</summary>
        Public Overrides Function GetPreferredSize(proposedSize As System.Drawing.Size) As System.Drawing.Size
            Dim tamanho = ComEsticados(MyBase.GetPreferredSize(proposedSize))
            If Not AutoSize OrElse Parent Is Nothing Then Return tamanho
            Dim outros = Parent.Controls.Cast(Of System.Windows.Forms.Control)().Where(Function(c) c IsNot Me AndAlso (c.Dock = System.Windows.Forms.DockStyle.Top OrElse c.Dock = System.Windows.Forms.DockStyle.Bottom)).Sum(Function(c) c.Height)
            Return New System.Drawing.Size(tamanho.Width, Math.Min(tamanho.Height, Parent.DisplayRectangle.Height - outros))
        End Function

        ''' <summary>
        ''' Anchored to the panel's top and bottom, a control spans its line; when nothing else sets the line's height (where
        ''' the twin would make the control 0 px high), the line is as tall as the control would be, within the panel.
        ''' </summary>
        Private Function Esticados() As IEnumerable(Of System.Windows.Forms.Control)
            Return Controls.Cast(Of System.Windows.Forms.Control)().Where(Function(c) ControlHelper.IsShown(c) AndAlso Not c.AutoSize AndAlso (c.Anchor And (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom)) = (System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom))
        End Function

        Private Function ComEsticados(tamanho As System.Drawing.Size) As System.Drawing.Size
            If Not Esticados().Any() Then Return tamanho
            Return New System.Drawing.Size(tamanho.Width, Math.Max(tamanho.Height, Esticados().Max(Function(c) c.PreferredSize.Height + c.Margin.Vertical) + Padding.Vertical))
        End Function

        Protected Overrides Sub OnLayout(levent As System.Windows.Forms.LayoutEventArgs)
            MyBase.OnLayout(levent)
            Dim vazios = Esticados().Where(Function(c) c.Height = 0).ToList()
            If vazios.Count = 0 Then Return
            SuspendLayout()
            For Each c In vazios
                c.Height = Math.Max(0, Math.Min(c.PreferredSize.Height, DisplayRectangle.Bottom - c.Top - c.Margin.Bottom))
            Next
            ResumeLayout(False)
        End Sub

        Protected Overrides Function CreateControlsInstance() As System.Windows.Forms.Control.ControlCollection
            Return New Gizmox.WebGUI.Forms.Control.ControlCollection(Me)
        End Function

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
