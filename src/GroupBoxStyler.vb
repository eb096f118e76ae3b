' Styles Gizmox group boxes through BaseStyle; ApplyDefaultStyles is empty. The title presets are
' layered: TemporarioTituloNoColor sets a bold font and the border colour, TemporarioTitulo adds
' black text, and TemporarioSubTitulo adds a regular-weight font on top.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

''' <summary>
''' Implementa métodos para aplicar estilo as instãncias do componente 
''' <see cref="GroupBox"/>
''' </summary>
''' <remarks></remarks>
Public Class GroupBoxStyler
    Inherits InovarMais.Core.Web.Style.BaseStyle(Of GroupBox)
    Implements InovarMais.Core.Web.Style.IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As GroupBox)

    End Sub

    Public Overloads Sub Apply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub TemporarioTitulo(c As GroupBox)
        TemporarioTituloNoColor(c)
        c.ForeColor = Color.Black
    End Sub

    Private Sub TemporarioSubTitulo(c As GroupBox)
        TemporarioTitulo(c)
        ' Must follow TemporarioTitulo, whose bold font it replaces; the result is regular black
        ' text with a DarkGray border.
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
    End Sub

    Private Sub TituloNoColor(c As GroupBox)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        ' Also sets ForeColor to black, giving the same result as TemporarioTitulo.
        c.ForeColor = Color.Black
        c.BorderColor = Color.DarkGray
    End Sub

    Private Sub TemporarioTituloNoColor(c As GroupBox)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        ' Leaves ForeColor as it was.
        c.BorderColor = Color.DarkGray
    End Sub
End Class
