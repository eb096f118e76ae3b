' Styles Gizmox check boxes through BaseStyle. Apply and ForceApply take any Control and pass it
' to the base class, and ApplyDefaultStyles overrides the base hook to colour the text blue. The
' private presets build on SetCommonStyle and then change font weight, check-mark alignment or
' text colour.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

''' <summary>
''' Aplica estilos específico às instâncias do Componente Check Box
''' </summary>
''' <remarks></remarks>
Public Class CheckBoxStyler
    Inherits BaseStyle(Of CheckBox)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As CheckBox)
        ' A CustomTemplate of "NoStyler" or "already_styled" opts the check box out, so it keeps
        ' its current ForeColor.
        If c.CustomTemplate <> "NoStyler" AndAlso c.CustomTemplate <> "already_styled" Then
            c.ForeColor = Color.Blue
        End If
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub TemporarioCheckBox(c As CheckBox)
        SetCommonStyle(c)
    End Sub

    Private Sub TemporarioCheckBoxBold(c As CheckBox)
        ' SetCommonStyle runs first because it sets a regular font, which the bold font below then
        ' replaces; reversing the order would leave the text regular.
        SetCommonStyle(c)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
    End Sub

    Private Sub TemporarioCheckBoxDireita(c As CheckBox)
        SetCommonStyle(c, ContentAlignment.MiddleRight)
    End Sub

    Private Sub TemporarioCheckBoxCentro(c As CheckBox)
        SetCommonStyle(c, ContentAlignment.MiddleCenter)
    End Sub

    Private Sub TextoAEsquerdaDaCheckBox(c As CheckBox)
        ' Reuses the MiddleRight preset, so the check mark sits to the right of the text.
        TemporarioCheckBoxDireita(c)
    End Sub

    ''' <summary>
    ''' Callers that omit checkAlign get the mark at MiddleLeft.
    ''' </summary>
    Private Sub SetCommonStyle(c As CheckBox, Optional ByVal checkAlign As ContentAlignment = ContentAlignment.MiddleLeft)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.ForeColor = Color.Gray
        c.CheckAlign = checkAlign
    End Sub

    Private Sub TextoAzulCheckBox(c As CheckBox)
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#28517A")
    End Sub

    Private Sub TextoPretoCheckBox(c As CheckBox)
        c.ForeColor = Color.Black
    End Sub

End Class
