' Styles forms derived from FormBase through BaseStyle. ApplyDefaultStyles is empty; the presets
' choose a pop-up frame or a background colour. PopUp and PopUp3D share a LightSteelBlue
' background, a 3-pixel blue border and screen centring, and differ only in window frame and
' caption buttons.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

''' <summary>
''' Implementa métodos para definir estilos específicos as instãncias do  
''' componente Form
''' </summary>
''' <remarks></remarks>
Public Class FormStyler
    Inherits InovarMais.Core.Web.Style.BaseStyle(Of InovarMais.Core.Web.FormBase)
    Implements InovarMais.Core.Web.Style.IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As InovarMais.Core.Web.FormBase)

    End Sub

    Public Overloads Sub Apply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub PopUp(c As InovarMais.Core.Web.FormBase)
        c.BackColor = Color.LightSteelBlue
        c.BorderColor = New BorderColor(Drawing.Color.Blue)
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = New BorderWidth(3)
        c.StartPosition = FormStartPosition.CenterScreen
        ' With no window frame, no title bar is drawn.
        c.FormBorderStyle = FormBorderStyle.None
    End Sub

    Private Sub PopUp3D(c As InovarMais.Core.Web.FormBase)
        c.BackColor = Color.LightSteelBlue
        c.BorderColor = New BorderColor(Drawing.Color.Blue)
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = New BorderWidth(3)
        c.StartPosition = FormStartPosition.CenterScreen
        c.FormBorderStyle = FormBorderStyle.Fixed3D
        c.MinimizeBox = False
        ' A Fixed3D frame shows a caption, so the minimise and maximise boxes are turned off
        ' explicitly.
        c.MaximizeBox = False
    End Sub

    Private Sub PopUpMove(c As InovarMais.Core.Web.FormBase)
        c.BackColor = Color.White
        c.BorderStyle = BorderStyle.None
        ' A tool-window frame gives a caption bar with only a close button; no coloured border is
        ' set.
        c.FormBorderStyle = FormBorderStyle.FixedToolWindow
        c.StartPosition = FormStartPosition.CenterScreen
    End Sub

    Private Sub PopUpMoveFundoBranco(c As InovarMais.Core.Web.FormBase)
        ' Sets only the white background and leaves the frame alone.
        c.BackColor = Color.White
    End Sub

    Private Sub FundoCinza(c As InovarMais.Core.Web.FormBase)
        c.BackColor = Color.Gainsboro
    End Sub

End Class
