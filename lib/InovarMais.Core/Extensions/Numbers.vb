Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module Numbers

        ''' <summary>The smallest integer not below the value.</summary>
        <Extension>
        Public Function ToInt_RoundedToNextValue(ByVal value As Double) As Integer
            Return CInt(Math.Ceiling(value))
        End Function

    End Module

End Namespace
