' Stand-in for the Gizmox.WebGUI web forms framework: cursors, convertible to and from the System.Windows.Forms ones.

Namespace Gizmox.WebGUI.Forms

    ''' <summary>
    ''' Unlike the Visual WebGUI cursors, which the browser shows, each cursor here only wraps a
    ''' Windows Forms cursor and converts implicitly, null staying null.
    ''' </summary>
    Public Class Cursor

        Private ReadOnly mobjCursor As System.Windows.Forms.Cursor

        Public Sub New(objCursor As System.Windows.Forms.Cursor)
            mobjCursor = objCursor
        End Sub

        Public Shared Widening Operator CType(objCursor As Cursor) As System.Windows.Forms.Cursor
            If objCursor Is Nothing Then Return Nothing
            Return objCursor.mobjCursor
        End Operator

        Public Shared Widening Operator CType(objCursor As System.Windows.Forms.Cursor) As Cursor
            If objCursor Is Nothing Then Return Nothing
            Return New Cursor(objCursor)
        End Operator

    End Class

    Public NotInheritable Class Cursors

        Public Shared ReadOnly Property [Default] As Cursor
            Get
                Return New Cursor(System.Windows.Forms.Cursors.Default)
            End Get
        End Property

        Public Shared ReadOnly Property WaitCursor As Cursor
            Get
                Return New Cursor(System.Windows.Forms.Cursors.WaitCursor)
            End Get
        End Property

        Public Shared ReadOnly Property Hand As Cursor
            Get
                Return New Cursor(System.Windows.Forms.Cursors.Hand)
            End Get
        End Property

    End Class

End Namespace
