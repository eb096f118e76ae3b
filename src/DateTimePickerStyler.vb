' Styles Gizmox date-time pickers through BaseStyle; ApplyDefaultStyles is empty, so only
' TemporarioDateTimePicker changes the look.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

''' <summary>
''' Implementa métodos para aplicar estilo as instãncias do componente 
''' DateTimePicker
''' </summary>
''' <remarks></remarks>
Public Class DateTimePickerStyler
    Inherits InovarMais.Core.Web.Style.BaseStyle(Of DateTimePicker)
    Implements InovarMais.Core.Web.Style.IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As DateTimePicker)

    End Sub

    Public Overloads Sub Apply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub TemporarioDateTimePicker(ByRef c As DateTimePicker)
        ' Tahoma, as for combo boxes and grid cells, rather than the Trebuchet MS used by check
        ' boxes.
        c.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        ' The text colour is parsed from an HTML hex string by ColorTranslator.FromHtml.
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#28517A")
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
        ' Height is fixed at 20 pixels, one less than TemporarioComboBox's 21; the width is left
        ' unchanged.
        c.Height = 20
    End Sub
End Class
