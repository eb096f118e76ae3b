' Stand-in for the Gizmox.WebGUI web forms framework: the Form control, a thin class over its System.Windows.Forms twin.

Namespace Gizmox.WebGUI.Forms

    Public Class Form
        Inherits System.Windows.Forms.Form
        Implements Gizmox.WebGUI.Forms.Control

        Private menmBorderStyle As BorderStyle

        ''' <summary>The frame goes around the window's content: a frame that a style gives the sized window keeps its client area.</summary>
        Public Shadows Property FormBorderStyle As FormBorderStyle
            Get
                Return CType(MyBase.FormBorderStyle, FormBorderStyle)
            End Get
            Set(value As FormBorderStyle)
                Dim cliente = ClientSize
                MyBase.FormBorderStyle = CType(value, System.Windows.Forms.FormBorderStyle)
                ClientSize = cliente
            End Set
        End Property

        ''' <summary>The window's size is the room its designer lays its controls in: the frame of any style goes around it.</summary>
        Public Shadows Property Size As System.Drawing.Size
            Get
                Return ClientSize
            End Get
            Set(value As System.Drawing.Size)
                ClientSize = value
            End Set
        End Property

        ''' <summary>The browser shows a button over a panel that only overlaps it: once loaded, the window keeps each of its buttons so.</summary>
        Protected Overrides Sub OnLoad(e As System.EventArgs)
            MyBase.OnLoad(e)
            MostraBotoes(Me)
        End Sub

        ''' <summary>
        ''' Each button within the control that a visible panel, in front of one of the button's containers, overlaps
        ''' without holding it whole comes up beside that panel, at its place, in front of it.
        ''' </summary>
        Private Sub MostraBotoes(contentor As System.Windows.Forms.Control)
            For Each filho In contentor.Controls.Cast(Of System.Windows.Forms.Control)().ToList()
                If Not TypeOf filho Is System.Windows.Forms.Button OrElse Not filho.Visible Then
                    MostraBotoes(filho)
                    Continue For
                End If
                Dim ramo = contentor
                While ramo IsNot Me
                    Dim nivel = ramo.Parent
                    Dim lugar = nivel.RectangleToClient(contentor.RectangleToScreen(filho.Bounds))
                    Dim frente = nivel.Controls.Cast(Of System.Windows.Forms.Control)().TakeWhile(Function(c) c IsNot ramo)
                    If frente.Any(Function(c) TypeOf c Is System.Windows.Forms.Panel AndAlso c.Visible AndAlso c.Bounds.IntersectsWith(lugar) AndAlso Not c.Bounds.Contains(lugar)) Then
                        nivel.Controls.Add(filho)
                        filho.Location = lugar.Location
                        filho.BringToFront()
                        Exit While
                    End If
                    ramo = nivel
                End While
            Next
        End Sub

        ''' <summary>Whether the window shows its close box (the title bar's control box).</summary>
        Public Property CloseBox As Boolean
            Get
                Return Me.ControlBox
            End Get
            Set(value As Boolean)
                Me.ControlBox = value
            End Set
        End Property

        ''' <summary>Timers the framework ran for the form on the client; kept as given.</summary>
        Public Property RegisteredTimers As Timer()

        Private menmModal As Boolean
        Private menmDisposePendente As Boolean

        ''' <summary>
        ''' Shows the form until it closes. Under Mono a form that disposes itself in its own click handler and then
        ''' opens another dialog keeps its modal loop running for good: while shown, its disposing waits for the loop's end.
        ''' </summary>
        Public Overloads Function ShowDialog() As System.Windows.Forms.DialogResult
            Return ShowDialog(Nothing)
        End Function

        Public Overloads Function ShowDialog(owner As System.Windows.Forms.IWin32Window) As System.Windows.Forms.DialogResult
            menmModal = True
            Try
                Return MyBase.ShowDialog(owner)
            Finally
                menmModal = False
                If menmDisposePendente Then Dispose()
            End Try
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso menmModal Then
                menmDisposePendente = True
                Return
            End If
            MyBase.Dispose(disposing)
        End Sub

        ''' <summary>Shows the form as a popup over the current window, until it closes.</summary>
        Public Sub ShowPopup()
            ShowDialog()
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

        Public Shadows Event FormClosing As FormClosingEventHandler

        Public Shadows Event FormClosed As FormClosedEventHandler

        Protected Overrides Sub OnFormClosing(e As System.Windows.Forms.FormClosingEventArgs)
            MyBase.OnFormClosing(e)
            Dim objArgs As New FormClosingEventArgs(e.CloseReason, e.Cancel)
            RaiseEvent FormClosing(Me, objArgs)
            e.Cancel = objArgs.Cancel
        End Sub

        Protected Overrides Sub OnFormClosed(e As System.Windows.Forms.FormClosedEventArgs)
            MyBase.OnFormClosed(e)
            RaiseEvent FormClosed(Me, New FormClosedEventArgs(e.CloseReason))
        End Sub

        Private menmAutoValidate As AutoValidate = AutoValidate.EnablePreventFocusChange

        ''' <summary>Validation on an event of the client maps to the twin's validation that lets the focus move.</summary>
        Public Shadows Property AutoValidate As AutoValidate
            Get
                Return menmAutoValidate
            End Get
            Set(value As AutoValidate)
                menmAutoValidate = value
                MyBase.AutoValidate = If(value = AutoValidate.[Event], System.Windows.Forms.AutoValidate.EnableAllowFocusChange, CType(value, System.Windows.Forms.AutoValidate))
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
