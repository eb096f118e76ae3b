' Stand-in for the Gizmox.WebGUI web forms framework: event arguments and handlers, over their System.Windows.Forms twins.

Namespace Gizmox.WebGUI.Forms

    Public Delegate Sub FormClosingEventHandler(sender As Object, e As FormClosingEventArgs)

    Public Class FormClosingEventArgs
        Inherits System.Windows.Forms.FormClosingEventArgs

        Public Sub New(enmCloseReason As System.Windows.Forms.CloseReason, blnCancel As Boolean)
            MyBase.New(enmCloseReason, blnCancel)
        End Sub

    End Class

    Public Delegate Sub FormClosedEventHandler(sender As Object, e As FormClosedEventArgs)

    Public Class FormClosedEventArgs
        Inherits System.Windows.Forms.FormClosedEventArgs

        Public Sub New(enmCloseReason As System.Windows.Forms.CloseReason)
            MyBase.New(enmCloseReason)
        End Sub

    End Class

    Public Delegate Sub DataGridViewCellEventHandler(sender As Object, e As DataGridViewCellEventArgs)

    Public Class DataGridViewCellEventArgs
        Inherits System.Windows.Forms.DataGridViewCellEventArgs

        Public Sub New(intColumnIndex As Integer, intRowIndex As Integer)
            MyBase.New(intColumnIndex, intRowIndex)
        End Sub

    End Class

    Public Delegate Sub KeyEventHandler(sender As Object, e As KeyEventArgs)

    Public Class KeyEventArgs
        Inherits System.Windows.Forms.KeyEventArgs

        Public Sub New(enmKeyData As System.Windows.Forms.Keys)
            MyBase.New(enmKeyData)
        End Sub

    End Class

    Public Delegate Sub LinkLabelLinkClickedEventHandler(sender As Object, e As LinkLabelLinkClickedEventArgs)

    Public Class LinkLabelLinkClickedEventArgs
        Inherits System.Windows.Forms.LinkLabelLinkClickedEventArgs

        Public Sub New(objLink As System.Windows.Forms.LinkLabel.Link)
            MyBase.New(objLink)
        End Sub

    End Class

    Public Delegate Sub DragEventHandler(sender As Object, e As DragEventArgs)

    Public Class DragEventArgs
        Inherits System.Windows.Forms.DragEventArgs

        Public Sub New(objData As System.Windows.Forms.IDataObject, intKeyState As Integer, intX As Integer, intY As Integer,
                       enmAllowedEffect As System.Windows.Forms.DragDropEffects, enmEffect As System.Windows.Forms.DragDropEffects)
            MyBase.New(objData, intKeyState, intX, intY, enmAllowedEffect, enmEffect)
        End Sub

    End Class

    ''' <summary>A drop of one framework component onto another.</summary>
    Public Class DragDropEventArgs
        Inherits DragEventArgs

        Public Sub New(objSource As Component, objExplicitTarget As Component, objArgs As System.Windows.Forms.DragEventArgs)
            MyBase.New(objArgs.Data, objArgs.KeyState, objArgs.X, objArgs.Y, objArgs.AllowedEffect, objArgs.Effect)
            Me.Source = objSource
            Me.ExplicitTarget = objExplicitTarget
        End Sub

        Public ReadOnly Property Source As Component

        Public ReadOnly Property ExplicitTarget As Component

    End Class

End Namespace
