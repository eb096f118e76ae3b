' Stand-in for the Gizmox.WebGUI web forms framework: helpers shared by the stand-in controls.

Namespace Gizmox.WebGUI.Forms

    Friend Module ControlHelper

        ''' <summary>True when the control holds controls of the framework (not only the inner parts of its twin).</summary>
        Public Function HasOwnChildren(objControl As System.Windows.Forms.Control) As Boolean
            For Each objChild As System.Windows.Forms.Control In objControl.Controls
                If TypeOf objChild Is Control Then Return True
            Next
            Return False
        End Function

        Private ReadOnly mobjVisibleInternal As System.Reflection.PropertyInfo = GetType(System.Windows.Forms.Control).GetProperty("VisibleInternal", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)

        ''' <summary>True when the control itself is visible, whether or not its parent is shown yet (as the twin's layout sees it).</summary>
        Public Function IsShown(objControl As System.Windows.Forms.Control) As Boolean
            Return If(mobjVisibleInternal Is Nothing, objControl.Visible, CBool(mobjVisibleInternal.GetValue(objControl)))
        End Function

        ''' <summary>The twin's border style closest to the framework's one.</summary>
        Public Function ToTwin(enmBorderStyle As BorderStyle) As System.Windows.Forms.BorderStyle
            Select Case enmBorderStyle
                Case BorderStyle.None, BorderStyle.Clear
                    Return System.Windows.Forms.BorderStyle.None
                Case BorderStyle.Fixed3D, BorderStyle.Inset, BorderStyle.Threed
                    Return System.Windows.Forms.BorderStyle.Fixed3D
                Case Else
                    Return System.Windows.Forms.BorderStyle.FixedSingle
            End Select
        End Function

    End Module

End Namespace
