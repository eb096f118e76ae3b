' Stand-in for the Telerik Reporting drawing types (units, sizes, margins) used by report layouts.
Namespace Telerik.Reporting.Drawing

    Public Enum UnitType
        Pixel
        Point
        Pica
        Inch
        Mm
        Cm
    End Enum

    Public Structure Unit
        ''' <summary>
        ''' Value and Type are writable fields in this stub, whereas Telerik's Unit exposes them as
        ''' read-only properties.
        ''' </summary>
        Public Value As Double
        Public Type As UnitType

        Public Sub New(value As Double, type As UnitType)
            Me.Value = value
            Me.Type = type
        End Sub

        Public Sub New(value As Double)
            Me.New(value, UnitType.Pixel)
        End Sub

        Public Shared Function Cm(value As Double) As Unit
            Return New Unit(value, UnitType.Cm)
        End Function

        Public Shared Function Mm(value As Double) As Unit
            Return New Unit(value, UnitType.Mm)
        End Function

        Public Shared Function Inch(value As Double) As Unit
            Return New Unit(value, UnitType.Inch)
        End Function

        Public Shared Function Point(value As Double) As Unit
            Return New Unit(value, UnitType.Point)
        End Function

        Public Shared Function Pixel(value As Double) As Unit
            Return New Unit(value, UnitType.Pixel)
        End Function

        ''' <summary>The length in PDF points (1/72 inch).</summary>
        Public Function ToPoints() As Double
            Select Case Type
                Case UnitType.Cm : Return Value * 72.0 / 2.54
                Case UnitType.Mm : Return Value * 72.0 / 25.4
                Case UnitType.Inch : Return Value * 72.0
                Case UnitType.Pica : Return Value * 12.0
                Case UnitType.Point : Return Value
                Case Else : Return Value * 72.0 / 96.0
            End Select
        End Function

        Public Overrides Function ToString() As String
            Return Value.ToString(Globalization.CultureInfo.InvariantCulture) & Type.ToString().ToLowerInvariant()
        End Function
    End Structure

    Public Structure SizeU
        Public Width As Unit
        Public Height As Unit

        Public Sub New(width As Unit, height As Unit)
            Me.Width = width
            Me.Height = height
        End Sub
    End Structure

    Public Structure PointU
        Public X As Unit
        Public Y As Unit

        Public Sub New(x As Unit, y As Unit)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Class MarginsU
        Public Property Left As Unit
        Public Property Right As Unit
        Public Property Top As Unit
        Public Property Bottom As Unit

        Public Sub New()
            Me.New(Unit.Cm(1), Unit.Cm(1), Unit.Cm(1), Unit.Cm(1))
        End Sub

        Public Sub New(left As Unit, right As Unit, top As Unit, bottom As Unit)
            Me.Left = left
            Me.Right = right
            Me.Top = top
            Me.Bottom = bottom
        End Sub
    End Class

End Namespace
