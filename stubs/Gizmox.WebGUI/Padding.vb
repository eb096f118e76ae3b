' Stand-in for the Gizmox.WebGUI web forms framework: Padding, convertible to and from its System.Windows.Forms twin.

Namespace Gizmox.WebGUI.Forms

    Public Structure Padding

        Public Sub New(intAll As Integer)
            Me.New(intAll, intAll, intAll, intAll)
        End Sub

        Public Sub New(intLeft As Integer, intTop As Integer, intRight As Integer, intBottom As Integer)
            Me.Left = intLeft
            Me.Top = intTop
            Me.Right = intRight
            Me.Bottom = intBottom
        End Sub

        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer

        Public Shared Widening Operator CType(objPadding As Padding) As System.Windows.Forms.Padding
            Return New System.Windows.Forms.Padding(objPadding.Left, objPadding.Top, objPadding.Right, objPadding.Bottom)
        End Operator

        Public Shared Widening Operator CType(objPadding As System.Windows.Forms.Padding) As Padding
            Return New Padding(objPadding.Left, objPadding.Top, objPadding.Right, objPadding.Bottom)
        End Operator

    End Structure

End Namespace
