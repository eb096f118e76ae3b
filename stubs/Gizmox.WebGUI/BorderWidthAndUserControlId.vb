' Stand-in for the Gizmox.WebGUI web forms framework: the border width of each side, and the number
' that identifies a user control in its session.

Namespace Gizmox.WebGUI.Forms

    Partial Public Class BorderWidth

        ''' <summary>A width for each side; Width is the widest of them.</summary>
        Public Sub New(intLeft As Integer, intTop As Integer, intRight As Integer, intBottom As Integer)
            Me.New(Math.Max(Math.Max(intLeft, intTop), Math.Max(intRight, intBottom)))
            Me.Left = intLeft
            Me.Top = intTop
            Me.Right = intRight
            Me.Bottom = intBottom
        End Sub

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer

    End Class

    Partial Public Class UserControl

        Private Shared mlngUltimoID As Long
        Private mlngID As Long

        ''' <summary>The number of the control, unique among the controls created by the program (given on first use).</summary>
        Public ReadOnly Property ID As Long
            Get
                If mlngID = 0 Then mlngID = Threading.Interlocked.Increment(mlngUltimoID)
                Return mlngID
            End Get
        End Property

    End Class

End Namespace
