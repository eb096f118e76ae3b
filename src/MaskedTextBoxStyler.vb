' Style for masked text boxes that plugs into the style system through IStyle. Apply and
' ForceApply only forward to BaseStyle. ApplyDefaultStyles sets nothing, so this style adds no
' properties of its own.
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web.Style

Public Class MaskedTextBoxStyler
	Inherits BaseStyle(Of MaskedTextBox)
	Implements IStyle

	Protected Overrides Sub ApplyDefaultStyles(c As MaskedTextBox)
	End Sub

	Public Overloads Sub Apply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
		MyBase.Apply(c)
	End Sub

	Public Overloads Sub ForceApply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.ForceApply
		MyBase.ForceApply(c)
	End Sub

	''' <summary>
	''' Sets Tahoma 8.25pt, a one-pixel dark grey single border and a fixed blue-grey text colour.
	''' </summary>
	Private Sub TemporarioMaskedTextBox(ByRef c As MaskedTextBox)
		c.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		c.BorderColor = CType(System.Drawing.Color.DarkGray, Gizmox.WebGUI.Forms.BorderColor)
		c.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
		c.BorderWidth = CType(1, Gizmox.WebGUI.Forms.BorderWidth)
		c.ForeColor = System.Drawing.ColorTranslator.FromHtml("#28517A")
	End Sub
End Class
