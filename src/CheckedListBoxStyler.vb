' Styles Gizmox checked list boxes through BaseStyle: the defaults colour the text blue, and one
' preset sets the font, a one-pixel border and a text colour from an HTML hex string.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

<Serializable()> _
Public Class CheckedListBoxStyler
    Inherits BaseStyle(Of CheckedListBox)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As CheckedListBox)
        ' Only "NoStyler" opts out here; unlike the check box styler, "already_styled" does not.
        If (c.CustomTemplate <> "NoStyler") Then
            c.ForeColor = Color.Blue
        End If

    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub CheckedListBox(c As CheckedListBox)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.BorderWidth = 1
        c.BorderStyle = BorderStyle.FixedSingle
        ' Overwrites any ForeColor set before it, including the blue default.
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#28517A")
    End Sub
End Class
