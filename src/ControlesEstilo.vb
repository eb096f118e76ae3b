' Sets the look of Gizmox WebGUI controls: one styler class for each control type (list box, list
' view, panel, radio button, tab control, text box, user control). Each class derives from
' BaseStyle for its control type and overrides ApplyDefaultStyles with that type's baseline
' appearance. Each class also implements IStyle by passing Apply and ForceApply straight to
' BaseStyle. The private subs each set one named look on a single control: font, colours, borders,
' alignment, size or a background image from the embedded resources.
Imports i9.EndPoint
Imports i9.Services
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Style
Imports InovarAlunos.EmbeddedResources


Public Class ListBoxStyler
    Inherits BaseStyle(Of ListBox)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As ListBox)
        ' A CustomTemplate of exactly "NoStyler" skips the default styling and keeps the control's
        ' own forecolor. Any other value, including Nothing, falls through to the blue-grey text.
        If c.CustomTemplate = "NoStyler" Then Exit Sub
        c.ForeColor = Color.FromArgb(40, 81, 122)
    End Sub

    ''' <summary>
    ''' Passes the IStyle call unchanged to BaseStyle, so the interface and the base class share one
    ''' implementation; the same pattern repeats in every styler below.
    ''' </summary>
    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    ''' <summary>
    ''' ForceApply is also passed through untouched; how it differs from Apply is decided entirely
    ''' inside BaseStyle.
    ''' </summary>
    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    ''' <summary>
    ''' Trebuchet MS at 8.25 pt with character set byte 0, plus a one-pixel dark grey single border.
    ''' </summary>
    Private Sub TemporarioListBox(c As ListBox)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderColor = Color.DarkGray
        c.BorderWidth = 1
    End Sub
End Class

Public Class ListViewStyler
    Inherits BaseStyle(Of ListView)
    Implements IStyle

    ''' <summary>
    ''' Every list view gets a silver single border; the width stays as the control had it unless
    ''' LVHeaderStyle sets it to 1.
    ''' </summary>
    Protected Overrides Sub ApplyDefaultStyles(c As ListView)
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderColor = Color.Silver
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    ''' <summary>
    ''' Shared helper where lvItens acts as a guard: 0 or more recolours the item, and a negative
    ''' value such as -1 leaves it unchanged.
    ''' </summary>
    Public Shared Sub LVTemporarioNovoStyle(lvItens As Integer, ByRef c As ListViewItem, cor As Color)
        If lvItens >= 0 Then
            c.ForeColor = cor
        End If
    End Sub

    Private Sub LVHeaderStyle(c As ListView)
        c.BorderColor = Color.Silver
        c.BorderWidth = 1
    End Sub
End Class

Public Class PanelStyler
    Inherits BaseStyle(Of Panel)
    Implements IStyle

    ''' <summary>
    ''' Panels get no default styling here; only the named helpers below change their appearance.
    ''' </summary>
    Protected Overrides Sub ApplyDefaultStyles(c As Panel)
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub PanelCC(c As Panel)
        ' Centre layout draws the gradient at its own size inside the fixed 31x18 panel rather
        ' than scaling it.
        c.BackgroundImage = MyResources.GetImage(MyResourcesImages.VerdeGradient)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Height = 18
        c.Width = 31
    End Sub

    Private Sub PanelPopUp(c As Panel)
        c.BackgroundImage = MyResources.GetImage(MyResourcesImages.FundoPopUp)
        ' Stretch scales the popup background to whatever size the panel has.
        c.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

    Private Sub PanelFundoBranco(c As Panel)
        c.BackColor = Color.White
    End Sub

    Private Sub PanelFundoColorido(c As Panel)
        ' #F1F1F1 and the #F0F0F0 below differ by only one step per channel, so the two greys are
        ' almost indistinguishable.
        c.BackColor = ColorTranslator.FromHtml("#F1F1F1")
    End Sub

    Private Sub PanelFundoCinzaSuave(c As Panel)
        c.BackColor = ColorTranslator.FromHtml("#F0F0F0")
    End Sub

    Private Sub PanelFundoCinzaEscuro(c As Panel)
        c.BackColor = ColorTranslator.FromHtml("#595959")
    End Sub

    Private Sub LabelBorderCinzaSuave(c As Panel)
        ' Works on a Panel despite its name, and uses the same #d5d5d5 one-pixel border as
        ' TxtBorderCinzaSuave on text boxes.
        c.BorderColor = ColorTranslator.FromHtml("#d5d5d5")
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
    End Sub

    Private Sub BtDashnoard(c As Panel)
        ' Icon buttons centre their icon unscaled and fix the panel size, here 26 wide by 18 high.
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Dashboard18)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Width = 26
        c.Height = 18
    End Sub

    Private Sub BtPesquisaAjuda(c As Panel)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.PesquisaAjuda18)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Width = 20
        c.Height = 20
    End Sub

    Private Sub BtYoutube(c As Panel)
        ' The YouTube and InovarProfessor icons get a wider 90x20 panel than the 20x20 square
        ' icons.
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.YouTube25_90)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Width = 90
        c.Height = 20
    End Sub

    Private Sub BtInovarProfessor(c As Panel)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.InovarProfessor)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Width = 90
        c.Height = 20
    End Sub

    Private Sub BtDataWareHouseChat(c As Panel)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Chat20)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Width = 20
        c.Height = 20
    End Sub

    Private Sub BtChatIA(c As Panel)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ChatIA20)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Width = 20
        c.Height = 20
    End Sub

    Private Sub pnlAlertAnimado(c As Panel)

        ' Unlike the button helpers, these stretch the icon to fill the panel, so the panel's size
        ' decides how large the icon is drawn.
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.alerta25)
        c.BackgroundImageLayout = ImageLayout.Stretch

    End Sub
    Private Sub pnlInfo(c As Panel)

        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.information)
        c.BackgroundImageLayout = ImageLayout.Stretch

    End Sub

End Class

Public Class RadioButtonStyler
    Inherits BaseStyle(Of RadioButton)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As RadioButton)
        ' Default radio look: grey 8.25 pt Trebuchet MS with the check mark on the left, the same
        ' values as TemporarioRadioButtonStyler.
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Color.DarkGray
        c.CheckAlign = ContentAlignment.MiddleLeft
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub Normal(c As RadioButton)
        c.ForeColor = Color.Blue
    End Sub

    Private Sub TemporarioRadioButtonStyler(ByRef c As RadioButton)
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Color.DarkGray
        c.CheckAlign = ContentAlignment.MiddleLeft
    End Sub

    Private Sub TemporarioRadioButtonStylerDireita(ByRef c As RadioButton)
        ' The order matters: the shared style sets CheckAlign to MiddleLeft, so the right
        ' alignment must come after it or it would be overwritten.
        TemporarioRadioButtonStyler(c)
        c.CheckAlign = ContentAlignment.MiddleRight
    End Sub

    Private Sub TextoPreto(ByRef c As RadioButton)
        c.ForeColor = Color.Black
    End Sub

    Private Sub WhiteText(ByRef c As RadioButton)
        ' Also resets the font and check alignment, so it gives a complete look with white text
        ' rather than only a colour change.
        c.Font = New Font("Trebuchet MS", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Color.White
        c.CheckAlign = ContentAlignment.MiddleLeft
    End Sub

End Class

Public Class TabControlStyler
    Inherits BaseStyle(Of TabControl)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As TabControl)
        ' -1 is the index meaning no tab is selected, so styling a tab control clears its
        ' selection.
        c.SelectedIndex = -1
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

End Class

Public Class TextBoxStyler
    Inherits BaseStyle(Of TextBox)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As TextBox)
        ' The default goes through TemporarioTextBox, so the default look and that named style
        ' always match.
        TemporarioTextBox(c)
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub TemporarioTextBox(ByRef c As TextBox)
        c.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.ForeColor = ColorTranslator.FromHtml("#28517A")
        c.BorderStyle = BorderStyle.FixedSingle
        c.TextAlign = HorizontalAlignment.Left
    End Sub

    Private Sub MaskedTextBoxData(ByRef c As MaskedTextBox)
        MaskedTextBoxBase(c)
        ' MaxLength 10 equals the mask length: 8 digits plus 2 separators in "00-00-0000".
        c.MaxLength = 10
        c.Mask = "00-00-0000"
        Dim minSize As Size = New Size(69, 21)
        ' Only a narrower control is resized, and the whole Size is replaced, so a 50x30 box
        ' becomes 69x21 while an 80x30 box is left alone.
        If c.Size.Width < minSize.Width Then c.Size = minSize
    End Sub

    Private Sub MaskedTextBoxHora(ByRef c As MaskedTextBox)
        MaskedTextBoxBase(c)
        ' "00:00" is 4 digits plus a colon, which gives 5 characters. A 30-wide box becomes 36x20.
        c.MaxLength = 5
        c.Mask = "00:00"
        Dim minSize As Size = New Size(36, 20)
        If c.Size.Width < minSize.Width Then c.Size = minSize
    End Sub

    Private Sub MaskedTextBoxBase(ByRef c As MaskedTextBox)
        ' Common base for the masked boxes. Callers run it first and then set the mask and length;
        ' it centres the text and turns off dragging.
        c.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
        c.ForeColor = ColorTranslator.FromHtml("#28517A")
        c.TextAlign = HorizontalAlignment.Center
        c.AllowDrag = False
    End Sub

    Private Sub BorderPopUp(ByRef c As TextBox)
        c.BorderColor = Color.LightSteelBlue
        c.BorderStyle = BorderStyle.FixedSingle
    End Sub

    Private Sub TemporarioTextBoxDisable(ByRef c As TextBox)
        c.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        ' Same as TemporarioTextBox except for the lighter grey #878787 text colour.
        c.ForeColor = ColorTranslator.FromHtml("#878787")
        c.BorderStyle = BorderStyle.FixedSingle
        c.TextAlign = HorizontalAlignment.Left
    End Sub

    Private Sub TemporarioTextBoxProcesso(ByRef c As TextBox)
        ' Same layout as TemporarioTextBox but with a larger 9 pt bold font.
        c.Font = New Font("Tahoma", 9.0!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.ForeColor = ColorTranslator.FromHtml("#28517A")
        c.BorderStyle = BorderStyle.FixedSingle
        c.TextAlign = HorizontalAlignment.Left
    End Sub

    Private Sub TemporarioTextBox_Center(ByRef c As TextBox)
        c.Font = New Font("Tahoma", 8.25!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        c.BorderColor = Color.DarkGray
        c.ForeColor = ColorTranslator.FromHtml("#28517A")
        c.BorderStyle = BorderStyle.FixedSingle
        c.TextAlign = HorizontalAlignment.Center
    End Sub

    Private Sub TextBoxBorderMaisClara(ByRef c As TextBox)
        ' Changes only the border colour, so it can be stacked on top of another text box style
        ' without resetting anything else.
        c.BorderColor = ColorTranslator.FromHtml("#A2A2A2")
    End Sub

    Private Sub TxtBorderCinzaSuave(ByRef c As TextBox)
        c.BorderColor = ColorTranslator.FromHtml("#d5d5d5")
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
    End Sub

    Private Sub TextBoxSemBorder(ByRef c As TextBox)
        ' Removes the border but keeps whatever border colour an earlier style set.
        c.BorderStyle = BorderStyle.None
    End Sub

    Private Sub TextoCorPreto(ByRef c As TextBox)
        c.ForeColor = ColorTranslator.FromHtml("#000000")
    End Sub

    Private Sub TextoAoCentro(ByRef c As TextBox)
        c.TextAlign = HorizontalAlignment.Center
    End Sub

    Private Sub TextoADireita(ByRef c As TextBox)
        c.TextAlign = HorizontalAlignment.Right
    End Sub
End Class

Public Class UserControlStyler
    Inherits BaseStyle(Of UserControlBase)
    Implements IStyle

    Protected Overrides Sub ApplyDefaultStyles(c As UserControlBase)
    End Sub

    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    Private Sub Header(c As UserControlBase)
        ' Only the background colour of a header control is set; size and font stay as they are.
        c.BackColor = ColorTranslator.FromHtml("#047792")
    End Sub

    ''' <summary>
    ''' Takes the more specific BarraImpressoesBasico type instead of UserControlBase, unlike the
    ''' other helpers in this class.
    ''' </summary>
    Private Sub BarraImpressao(c As BarraImpressoesBasico)
        c.BackColor = Color.DarkGray
    End Sub

    Private Sub PreImpressao(c As UserControlBase)
        ' Gives the control a fixed 328x72 size regardless of what it was before.
        c.Size = New Size(328, 72)
    End Sub

End Class
