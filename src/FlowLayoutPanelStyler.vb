' Styles Gizmox flow layout panels through BaseStyle: Apply and ForceApply pass the control to the
' base class, ApplyDefaultStyles does nothing, and the single preset sets only a background
' colour.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

''' <summary>
''' Implementa métodos para aplicar estilo as instãncias do componente 
''' FlowLayoutPanel
''' </summary>
''' <remarks></remarks>
Public Class FlowLayoutPanelStyler
    Inherits InovarMais.Core.Web.Style.BaseStyle(Of FlowLayoutPanel)
    Implements InovarMais.Core.Web.Style.IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As FlowLayoutPanel)

    End Sub

    Public Overloads Sub Apply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub FlowLayoutPanelFundoColorido(c As FlowLayoutPanel)
        ' The colour is parsed from an HTML hex string, and only BackColor changes.
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
    End Sub

End Class
