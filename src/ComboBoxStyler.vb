' Styles Gizmox combo boxes through BaseStyle. ApplyDefaultStyles is empty, so a combo box changes
' only through the private presets: TemporarioComboBox sets the full look, and the others adjust
' only the border.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

''' <summary>
''' Implementa métodos para aplicação de estilos específicos as instâncias do 
''' componente ComboBox
''' </summary>
''' <remarks></remarks>
<Serializable()> _
Public Class ComboBoxStyler
    Inherits BaseStyle(Of ComboBox)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As ComboBox)

    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub TemporarioComboBox(ByRef c As ComboBox)
        c.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.ForeColor = Color.Black
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
        ' Pins the height to 21 pixels and keeps the current width.
        c.Size = New Size(c.Width, 21)
    End Sub

    Private Sub CmbBoxBorderMaisClara(ByRef c As ComboBox)
        ' Only the colour changes; border style and width stay as set before, so the border shows
        ' only if a style was already enabled.
        c.BorderColor = Drawing.ColorTranslator.FromHtml("#A2A2A2")
    End Sub

    Private Sub CmbBorderCinzaSuave(ByRef c As ComboBox)
        c.BorderColor = Drawing.ColorTranslator.FromHtml("#d5d5d5")
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
    End Sub

    Private Sub ComboBoxSemBorder(ByRef c As ComboBox)
        c.BorderStyle = BorderStyle.None
    End Sub

End Class
