Imports System.Drawing
Imports System.Runtime.CompilerServices

Namespace InovarMais.Core.Extensions

    Public Module Predicados

        ''' <summary>A condition that holds when both hold (the second is not asked when the first fails).</summary>
        <Extension>
        Public Function [And](Of T)(ByVal primeira As Func(Of T, Boolean), ByVal segunda As Func(Of T, Boolean)) As Func(Of T, Boolean)
            If primeira Is Nothing Then Return segunda
            If segunda Is Nothing Then Return primeira
            Return Function(x) primeira(x) AndAlso segunda(x)
        End Function

    End Module

    Partial Public Module UiExtensions

        ''' <summary>Styles the control again from its CustomTemplate (the control alone, not its children).</summary>
        <Extension>
        Public Sub ForceApplyCustomTemplate(ByVal gc As Gizmox.WebGUI.Forms.Control)
            ForceApplyCustomTemplate(gc, False)
        End Sub

    End Module

End Namespace

Namespace InovarMais.Core.Web

    Public Module Controlos

        ''' <summary>The controls inside the one given (at any depth) that are of the type given, parents first.</summary>
        Public Function GetControlsOfType(ByVal control As System.Windows.Forms.Control, ByVal tipo As Type) As List(Of Gizmox.WebGUI.Forms.Control)
            Dim res As New List(Of Gizmox.WebGUI.Forms.Control)
            If control Is Nothing OrElse tipo Is Nothing Then Return res
            For Each c As System.Windows.Forms.Control In control.Controls
                Dim g = TryCast(c, Gizmox.WebGUI.Forms.Control)
                If g IsNot Nothing AndAlso tipo.IsInstanceOfType(c) Then res.Add(g)
                res.AddRange(GetControlsOfType(c, tipo))
            Next
            Return res
        End Function

    End Module

End Namespace
