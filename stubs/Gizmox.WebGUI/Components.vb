' Stand-in for the Gizmox.WebGUI web forms framework: components and items, thin classes over their System.Windows.Forms twins.

Namespace Gizmox.WebGUI.Forms

    Public Class ToolTip
        Inherits System.Windows.Forms.ToolTip

        Public Sub New()
        End Sub

    End Class

    Public Class ErrorProvider
        Inherits System.Windows.Forms.ErrorProvider

        Public Sub New()
        End Sub

    End Class

    Public Class Timer
        Inherits System.Windows.Forms.Timer

        Public Sub New()
        End Sub

        Public Sub New(objContainer As System.ComponentModel.IContainer)
            MyBase.New(objContainer)
        End Sub

    End Class

    Public Class ContextMenu
        Inherits System.Windows.Forms.ContextMenu

        Public Sub New()
        End Sub

    End Class

    Public Class MenuItem
        Inherits System.Windows.Forms.MenuItem

        Public Sub New()
        End Sub

    End Class

    Public Class ColumnHeader
        Inherits System.Windows.Forms.ColumnHeader

        Private mblnVisible As Boolean = True
        Private mintWidth As Integer

        Public Sub New()
        End Sub

        Public Property Image As Gizmox.WebGUI.Common.Resources.ResourceHandle

        Public Property Type As ListViewColumnType

        Public Property PreferedItemHeight As Integer

        ''' <summary>A hidden column keeps its width for when it is shown again.</summary>
        Public Property Visible As Boolean
            Get
                Return mblnVisible
            End Get
            Set(value As Boolean)
                ' Hiding sets the twin's Width to 0 and showing restores the width saved then. So
                ' while hidden, Width reads 0, and a width set while hidden makes the column
                ' appear and is overwritten on show. In the framework, Visible leaves Width as it
                ' is.
                If value = mblnVisible Then Return
                mblnVisible = value
                If value Then
                    Me.Width = mintWidth
                Else
                    mintWidth = Me.Width
                    Me.Width = 0
                End If
            End Set
        End Property

    End Class

    Public Class ListViewItem
        Inherits System.Windows.Forms.ListViewItem
        Implements Component

        Private mblnAllowDrop As Boolean

        Public Sub New()
        End Sub

        ''' <summary>Raised when an item is dropped on this one.</summary>
        Public Event DragDrop As DragEventHandler

        ''' <summary>The item can be dragged.</summary>
        Public Property AllowDrag As Boolean

        ''' <summary>Items can be dropped on this one.</summary>
        Public Property AllowDrop As Boolean
            Get
                Return mblnAllowDrop
            End Get
            Set(value As Boolean)
                mblnAllowDrop = value
                If value AndAlso Me.ListView IsNot Nothing Then Me.ListView.AllowDrop = True
            End Set
        End Property

        ''' <summary>The components this item may be dropped on; any when none are given.</summary>
        Public Property DragTargets As Component()

        ''' <summary>Shows the item's current values again.</summary>
        Public Sub Update()
            If Me.ListView IsNot Nothing Then Me.ListView.Invalidate()
        End Sub

        Friend Sub OnDragDrop(objArgs As DragEventArgs)
            RaiseEvent DragDrop(Me, objArgs)
        End Sub

        ''' <summary>The sub-items of the item; a sub-item may hold a control.</summary>
        Public Shadows ReadOnly Property SubItems As ListViewSubItemCollection
            Get
                Return New ListViewSubItemCollection(Me)
            End Get
        End Property

        ''' <summary>The sub-items of an item, over the twin's collection.</summary>
        Public Class ListViewSubItemCollection

            Private ReadOnly mobjItem As System.Windows.Forms.ListViewItem

            Friend Sub New(objItem As System.Windows.Forms.ListViewItem)
                mobjItem = objItem
            End Sub

            Default Public ReadOnly Property Item(intIndex As Integer) As System.Windows.Forms.ListViewItem.ListViewSubItem
                Get
                    Return mobjItem.SubItems(intIndex)
                End Get
            End Property

            Public ReadOnly Property Count As Integer
                Get
                    Return mobjItem.SubItems.Count
                End Get
            End Property

            Public Function Add(strText As String) As System.Windows.Forms.ListViewItem.ListViewSubItem
                Return mobjItem.SubItems.Add(strText)
            End Function

            ''' <summary>
            ''' The control is not placed in the cell in this stub: the twin list draws only the
            ''' control's text, kept in step through TextChanged, while the framework shows the
            ''' control itself in the cell.
            ''' </summary>
            Public Function Add(objControl As Control) As ListViewSubControlItem
                Dim objSubItem As New ListViewSubControlItem(mobjItem, objControl)
                mobjItem.SubItems.Add(objSubItem)
                Return objSubItem
            End Function

        End Class

        ''' <summary>A sub-item that holds a control; its text follows the control's text.</summary>
        Public Class ListViewSubControlItem
            Inherits System.Windows.Forms.ListViewItem.ListViewSubItem

            Public Sub New(objOwner As System.Windows.Forms.ListViewItem, objControl As Control)
                MyBase.New(objOwner, objControl.Text)
                Me.Control = objControl
                AddHandler DirectCast(objControl, System.Windows.Forms.Control).TextChanged, Sub() Me.Text = objControl.Text
            End Sub

            Public ReadOnly Property Control As Control

        End Class

        ''' <summary>Disposing an item takes it out of its list.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            If Me.ListView IsNot Nothing Then Me.Remove()
        End Sub

    End Class

    Public Class ColumnStyle
        Inherits System.Windows.Forms.ColumnStyle

        Public Sub New(enmSizeType As SizeType, sngWidth As Single)
            MyBase.New(CType(enmSizeType, System.Windows.Forms.SizeType), sngWidth)
        End Sub

    End Class

    Public Class RowStyle
        Inherits System.Windows.Forms.RowStyle

        Public Sub New(enmSizeType As SizeType, sngHeight As Single)
            MyBase.New(CType(enmSizeType, System.Windows.Forms.SizeType), sngHeight)
        End Sub

    End Class

    ''' <summary>A range of dates, convertible to and from its System.Windows.Forms twin (which cannot be inherited).</summary>
    Public Class SelectionRange

        Public Sub New(dtmStart As Date, dtmEnd As Date)
            Me.Start = dtmStart
            Me.End = dtmEnd
        End Sub

        Public Property Start As Date

        Public Property [End] As Date

        Public Shared Widening Operator CType(objRange As SelectionRange) As System.Windows.Forms.SelectionRange
            If objRange Is Nothing Then Return Nothing
            Return New System.Windows.Forms.SelectionRange(objRange.Start, objRange.End)
        End Operator

        Public Shared Widening Operator CType(objRange As System.Windows.Forms.SelectionRange) As SelectionRange
            If objRange Is Nothing Then Return Nothing
            Return New SelectionRange(objRange.Start, objRange.End)
        End Operator

    End Class

End Namespace
