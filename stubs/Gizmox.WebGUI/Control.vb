' Stand-in for the Gizmox.WebGUI web forms framework: the Control type. Every stand-in control implements it, so any of them can be held as a Control.

Namespace Gizmox.WebGUI.Forms

    Public Interface Control
        Inherits Component

        Property Text As String
        Property Visible As Boolean
        Property Enabled As Boolean
        Property Tag As Object
        Property Width As Integer
        Property Height As Integer
        Property Dock As DockStyle
        Property Font As System.Drawing.Font
        Property Cursor As System.Windows.Forms.Cursor
        ReadOnly Property Parent As System.Windows.Forms.Control
        ReadOnly Property Controls As Control.ControlCollection
        ReadOnly Property HasChildren As Boolean
        Property CustomTemplate As String
        Event Click As EventHandler
        ReadOnly Property Context As Gizmox.WebGUI.Common.Interfaces.IContext
        Sub BringToFront()

        Class ControlCollection
            Inherits System.Windows.Forms.Control.ControlCollection

            Public Sub New(owner As System.Windows.Forms.Control)
                MyBase.New(owner)
            End Sub

        End Class

    End Interface

    ''' <summary>The framework's collection members that the Windows Forms twin lacks.</summary>
    Public Module ControlCollectionExtensions
        ''' <summary>Adds the control at the given position among its siblings.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Sub Insert(controls As System.Windows.Forms.Control.ControlCollection, index As Integer, value As System.Windows.Forms.Control)
            controls.Add(value)
            controls.SetChildIndex(value, index)
        End Sub
    End Module

End Namespace
