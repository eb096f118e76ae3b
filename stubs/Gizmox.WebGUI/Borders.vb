' Stand-in for the Gizmox.WebGUI web forms framework: border colour and width, kept as given.

Namespace Gizmox.WebGUI.Forms

    Public Class BorderColor

        Public Sub New(objColor As System.Drawing.Color)
            Me.Color = objColor
        End Sub

        Public Property Color As System.Drawing.Color

        Public Shared Widening Operator CType(objColor As System.Drawing.Color) As BorderColor
            Return New BorderColor(objColor)
        End Operator

    End Class

    Public Class BorderWidth

        Public Sub New(intWidth As Integer)
            Me.Width = intWidth
        End Sub

        Public Property Width As Integer

        Public Shared Widening Operator CType(intWidth As Integer) As BorderWidth
            Return New BorderWidth(intWidth)
        End Operator

    End Class

End Namespace
