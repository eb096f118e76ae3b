' Styles Visual WebGUI buttons. ApplyDefaultStyles gives each Button a baseline font and
' background, picks one of two looks from the space-separated tokens of its CustomTemplate, and
' hides buttons whose template is exactly one of two names. The many private subs each take a
' Button and overwrite a few properties: mostly they clear the caption and set an embedded icon
' from MyResources as a centred or stretched background, then add size, colours and
' flat-appearance settings. Some sub names match the template names tested in ApplyDefaultStyles,
' such as BtDescarregaManual and BtManualIconPequeno. The only state touched is the Button passed
' in, and a few subs build on others, so changes to BtnHistorico, GravarDadosOficio_Style or
' SetFlatButton also reach the subs that call them.
Imports System.Drawing

Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.VisualEffects

Imports InovarMais.Core.Web.Style
Imports InovarAlunos.EmbeddedResources

''' <summary>
''' Inherits the Button-typed BaseStyle for the ApplyDefaultStyles hook and also implements the
''' untyped IStyle, so code holding a plain Control can reach the same styling.
''' </summary>
Public Class ButtonStyler
    Inherits BaseStyle(Of Button)
    Implements IStyle

    ''' <summary>
    ''' Builds the baseline look in a fixed order: background, then flat text style and font, then
    ''' the template-based branch, then the visibility rule. Later steps overwrite earlier ones, so
    ''' moving a step changes the result.
    ''' </summary>
    Protected Overrides Sub ApplyDefaultStyles(c As Button)
        '-----------------------------------------------------------------------------------------
        'Background
        '-----------------------------------------------------------------------------------------
        c.BackColor = Color.White

        '-----------------------------------------------------------------------------------------
        'Text style
        '-----------------------------------------------------------------------------------------
        c.FlatStyle = FlatStyle.Flat
        ' Tahoma at 8.25 points, regular, character set 0. This font stays on the button unless a
        ' later sub such as Standard, BtReport_Style, BtFontSize5 or a BTFlatFundo one replaces
        ' it.
        c.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))

        ' The template is split on single spaces and each token is compared whole, ignoring case.
        ' For example, "btsotexto Height25" yields {"btsotexto", "Height25"} and takes this
        ' branch, as do null, empty or blank templates. "BtSoTextoWhite" or "BtGravar_Style" has
        ' no exact BtSoTexto token and falls to Else.
        If (String.IsNullOrWhiteSpace(c.CustomTemplate) OrElse c.CustomTemplate.Split(CChar(" ")).Contains("BtSoTexto", StringComparer.OrdinalIgnoreCase)) Then
            c.ForeColor = Color.White
            ' The White background set at the top is replaced here and again in the Else branch,
            ' so the default background always ends Transparent.
            c.BackColor = Color.Transparent
            ' A new effect object is created for each button instead of one instance being shared
            ' between controls.
            Dim visualEffect = New BorderRadiusVisualEffect(4)
            c.VisualEffect = visualEffect
        Else
            ' The Else branch gives black text and undoes the Flat style chosen above.
            c.ForeColor = Color.Black
            c.BackColor = Color.Transparent
            ' Standard style with no border, plus transparent hover and press colours, means the
            ' button shows no frame and no highlight when the pointer moves over it or presses it.
            c.FlatStyle = FlatStyle.Standard
            c.BorderStyle = BorderStyle.None
            c.FlatAppearance.MouseDownBackColor = Color.Transparent
            c.FlatAppearance.MouseOverBackColor = Color.Transparent
        End If

        ' Unlike the check above, this compares the whole template string, not its tokens.
        ' "BtDescarregaManual" hides the button, but "BtDescarregaManual Height25" does not. A
        ' null template matches neither entry, so nothing is hidden.
        If {"BtDescarregaManual", "BtManualIconPequeno"}.ToList().Contains(c.CustomTemplate, StringComparer.OrdinalIgnoreCase) Then
            ' Visible is only ever set to False here. Buttons with any other template keep the
            ' visibility they already had.
            c.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Accepts any Control to satisfy IStyle and passes it unchanged to the base class, so the
    ''' interface and typed paths share one implementation.
    ''' </summary>
    Public Overloads Sub Apply(c As Control) Implements IStyle.Apply
        MyBase.Apply(c)
    End Sub

    ''' <summary>
    ''' Same forwarding as Apply, for the base class's forced variant.
    ''' </summary>
    Public Overloads Sub ForceApply(c As Control) Implements IStyle.ForceApply
        MyBase.ForceApply(c)
    End Sub

    ''' <summary>
    ''' Square white button with a dark grey 1-pixel border and matching dark grey text. Its rounded
    ''' effect uses the same argument, 4, as the default BtSoTexto branch.
    ''' </summary>
    Private Sub BtSoTextoWhite(ByVal c As Button)
        '-----------------------------------------------------------------------------------------
        'Estilo Quadrado Branco com Border Cinzento
        '-----------------------------------------------------------------------------------------
        c.BackColor = Color.White
        c.ForeColor = Color.FromArgb(64, 64, 64)
        c.BorderStyle = BorderStyle.FixedSingle
        c.BorderWidth = 1
        c.BorderColor = Color.FromArgb(64, 64, 64)
        ' Builds a fresh effect object, which replaces any effect the default step attached.
        c.VisualEffect = New BorderRadiusVisualEffect(4)
    End Sub

    ''' <summary>
    ''' Changes only the height. The width and every other property are left as earlier steps set
    ''' them.
    ''' </summary>
    Private Sub Height25(ByVal c As Button)
        c.Height = 25
    End Sub


    ''' <summary>
    ''' Icon-only pattern used by most subs below: the caption is blanked so no text is drawn over
    ''' the background icon, and the icon is centred at its own size.
    ''' </summary>
    Private Sub BtnInformation(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Information16_16)
        c.BackgroundImageLayout = ImageLayout.Center
        ' An 18 by 18 button around a 16 by 16 icon leaves a one-pixel margin on each side.
        c.Size = New Size(18, 18)
    End Sub

    ''' <summary>
    ''' A 20 by 20 button holding a centred search-style icon.
    ''' </summary>
    Private Sub PesquisarOKVerde(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MinhasPesquisas2_20)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Uses the same icon as Pesquisar and BtPesquisar, but sizes the button to 20 by 20 instead of
    ''' 25 by 25.
    ''' </summary>
    Private Sub PesquisarCEdu(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Pesquisar25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Delegates entirely to BtnHistorico, so any change there also changes this style.
    ''' </summary>
    Private Sub BtnInfoCEdu(ByVal c As Button)
        BtnHistorico(c)
    End Sub

    ''' <summary>
    ''' The 25 by 25 icon is centred without scaling in an 18 by 18 button, so Center layout can
    ''' clip its edges.
    ''' </summary>
    Private Sub BtnHistorico(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.InformacoesGZ25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(18, 18)
    End Sub

    ''' <summary>
    ''' Keeps the current background and size and shows a literal X caption.
    ''' </summary>
    Private Sub Apagar(ByVal c As Button)
        c.Text = "X"
    End Sub

    ''' <summary>
    ''' A 25 by 25 button around a 24 by 24 save icon.
    ''' </summary>
    Private Sub Gravar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Floppy24_24)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' Stretch layout scales the icon to whatever size the button already has; no size is set here.
    ''' A zero flat border size removes the frame.
    ''' </summary>
    Private Sub GravarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.BackupGZ25_25)
        ' Stretch here, unlike the Center layout of the other Oficio icon subs, makes the icon
        ' follow the button's dimensions.
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Same layout as GravarOficio with a different icon, so either can replace the other without a
    ''' change in size or border.
    ''' </summary>
    Private Sub GravarOficioRecuperado(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SyncOficio_24_24)
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Text button. Stretch layout only matters if a background image is already set, because this
    ''' sub assigns none.
    ''' </summary>
    Private Sub GravarDadosOficio_Style(ByVal c As Button)
        c.Text = "Guardar ofício"
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Reuses GravarDadosOficio_Style for layout and border, then overrides its caption and adds
    ''' green and white colours.
    ''' </summary>
    Private Sub PreVisualizarOficio_Style(ByVal c As Button)
        ' This must run first; if it ran after the next line, the caption would revert to the save
        ' text.
        GravarDadosOficio_Style(c)
        c.Text = "Pré-visualizar ofício"
        c.BackColor = Color.YellowGreen
        c.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Stretched refresh icon with no border, like the other stretched Oficio buttons.
    ''' </summary>
    Private Sub RecuperarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.RefreshGZ)
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' The Oficio subs from here down to PreVisualizarOficio share one shape: caption cleared, icon
    ''' centred, flat border zero, size untouched. Only the icon differs.
    ''' </summary>
    Private Sub ArquivarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.BookArchive25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub AdicionarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Add25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub ApagarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteNG25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub ImprimirOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.PrintGZ25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub DuplicarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.CopyGZ25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Shares the name stem of PreVisualizarOficio_Style, but this sub is icon-only and sets no
    ''' colours.
    ''' </summary>
    Private Sub PreVisualizarOficio(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ViewGZ25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Sets no size, so the centred icon keeps whatever button size the designer or the defaults
    ''' gave.
    ''' </summary>
    Private Sub BtGravar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Save24_24)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Right-aligned caption next to a 20 by 20 save icon. The None layout draws the image unscaled
    ''' from the top-left corner, which keeps the caption clear of it.
    ''' </summary>
    Private Sub BtGravarComTexto_Style(ByVal c As Button)
        c.Text = "Guardar"
        c.TextAlign = ContentAlignment.MiddleRight
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Save20_20)
        c.BackgroundImageLayout = ImageLayout.None
        c.BackColor = Color.White
        c.ForeColor = Color.Blue
    End Sub

    ''' <summary>
    ''' Identical to BtGravarComTexto_Style except for the icon resource, so the two can be swapped
    ''' without layout changes.
    ''' </summary>
    Private Sub BtGravarComIconMini_Style(ByVal c As Button)
        c.Text = "Guardar"
        c.TextAlign = ContentAlignment.MiddleRight
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SaveGZ)
        c.BackgroundImageLayout = ImageLayout.None
        c.BackColor = Color.White
        c.ForeColor = Color.Blue
    End Sub

    ''' <summary>
    ''' Inactive state for the large save button. AlertGravarGrande uses the same 72 by 29 size, so
    ''' switching between them does not move the surrounding layout.
    ''' </summary>
    Private Sub BtGravarGrandeInativo(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SaveInactivoGZ72_29)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(72, 29)
    End Sub

    ''' <summary>
    ''' Blue caption centred on a white face. No image is assigned; None only stops any existing
    ''' background from being stretched or tiled.
    ''' </summary>
    Private Sub BtComTexto(ByVal c As Button)
        c.TextAlign = ContentAlignment.MiddleCenter
        c.BackgroundImageLayout = ImageLayout.None
        c.BackColor = Color.White
        c.ForeColor = Color.Blue
    End Sub
    ''' <summary>
    ''' Same as BtComTexto but leaves the text colour as it was.
    ''' </summary>
    Private Sub BtComTextoSemAzul(ByVal c As Button)
        c.TextAlign = ContentAlignment.MiddleCenter
        c.BackgroundImageLayout = ImageLayout.None
        c.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' BtCopiarFlat and BtCopiar_Style set identical properties.
    ''' </summary>
    Private Sub BtCopiarFlat(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Copy25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub
    Private Sub BtCopiar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Copy25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub
    ''' <summary>
    ''' The three BtAviso variants share the email icon and differ in size and flat settings.
    ''' </summary>
    Private Sub BtAviso_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Email25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' Adds Flat style on top of BtAviso_Style. Under the default BtSoTexto branch the button is
    ''' already Flat, so this only changes templates that took the Else branch.
    ''' </summary>
    Private Sub BtAviso_StyleSemBordas(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Email25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
        c.FlatStyle = FlatStyle.Flat
    End Sub

    ''' <summary>
    ''' A 16 by 16 button around a 25 by 25 icon. With Center layout and no scaling, the icon's
    ''' edges are cropped.
    ''' </summary>
    Private Sub BtAviso_StyleSemBordas16(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Email25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(16, 16)
        c.FlatStyle = FlatStyle.Flat
        ' A transparent flat border and a white hover colour keep the small icon from gaining a
        ' frame or a coloured highlight.
        c.FlatAppearance.BorderColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.White
    End Sub

    ''' <summary>
    ''' A non-square 28 by 18 size fits the OK icon.
    ''' </summary>
    Private Sub BtOK_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.OkGZ)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(28, 18)
    End Sub

    ''' <summary>
    ''' A 116 by 24 button sized for a wide image, which suggests the image carries its own label,
    ''' since the caption is cleared.
    ''' </summary>
    Private Sub BtAgendarReuniao(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.AdicionarReuniaoOficio)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatStyle = FlatStyle.Flat
        c.Size = New Size(116, 24)
    End Sub

    ''' <summary>
    ''' No size is set; compare BtAdicionar_Style2020, which adds a 20 by 20 size.
    ''' </summary>
    Private Sub BtAdicionar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Add24_24)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' A 20 by 20 button with a 24 by 24 icon centred unscaled, so two pixels are lost on each
    ''' edge.
    ''' </summary>
    Private Sub BtAdicionar_Style2020(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Add24_24)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' The Delete icon with no size; BtApagar_Style2020 adds the 20 by 20 size.
    ''' </summary>
    Private Sub BtApagar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Delete25_25)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtApagar_Style2020(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Delete25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Despite the size-like name, no size is set here; this sets the same properties as
    ''' BtApagarGridFlat_Style.
    ''' </summary>
    Private Sub BtApagarTam25_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteNowGRID)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Clears the caption and sets the size but assigns no icon, so any background image already
    ''' present is kept.
    ''' </summary>
    Private Sub BtTam20_Style(ByVal c As Button)
        c.Text = ""
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Changes only the size, so it can be combined with icon subs that leave size alone.
    ''' </summary>
    Private Sub BtTam25_Style(ByVal c As Button)
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' Arial bold at 5 points; BtFontSize7 below differs only in point size. Either replaces the
    ''' default Tahoma font.
    ''' </summary>
    Private Sub BtFontSize5(ByVal c As Button)
        c.Font = New System.Drawing.Font("Arial", 5, FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    Private Sub BtFontSize7(ByVal c As Button)
        c.Font = New System.Drawing.Font("Arial", 7, FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    ''' <summary>
    ''' White delete icon on the same #047792 blue used by BtLetraIFundoAzul, BtLetraPFundoAzul and
    ''' BtNaBarraPerfil.
    ''' </summary>
    Private Sub BtApagarFundoAzul(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteWhite)
        c.BackgroundImageLayout = ImageLayout.Center
        ' ColorTranslator parses the HTML hex string into an opaque color each time the sub runs.
        c.BackColor = ColorTranslator.FromHtml("#047792")
    End Sub

    ''' <summary>
    ''' The Atualizar and Migrar subs share one shape: caption cleared, icon centred, size
    ''' untouched.
    ''' </summary>
    Private Sub BtAtualizarSige_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.AtualizarSige)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtAtualizarSigeAluno_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.AtualizarSigeAluno)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtAtualizarMisi_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.AtualizarMISI)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtMigrar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Migrar)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Sets the same properties as BtApagarTam25_Style; BtApagarGridFlatDisbled_Style below swaps
    ''' in the inactive icon.
    ''' </summary>
    Private Sub BtApagarGridFlat_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteNowGRID)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' BtApagarCaixoteGridFlatDisabled below sets the same properties.
    ''' </summary>
    Private Sub BtApagarGridFlatDisbled_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteInctiveNowGRID)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    Private Sub BtApagarCaixoteGridFlatDisabled(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteInctiveNowGRID)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Same icon as Print and PrintOnGrid, but sets no size.
    ''' </summary>
    Private Sub BtImprime_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Imprimir2020)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtImpressora_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Impresora)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' The white background restores what the default BtSoTexto branch would otherwise leave
    ''' transparent.
    ''' </summary>
    Private Sub BtAnexar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Anexo)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Only the icon differs from the other centred delete styles.
    ''' </summary>
    Private Sub BtEliminarTexto(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DeleteNoTextWhite)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' ApplyDefaultStyles hides buttons whose whole template is this name, so this sub's icon shows
    ''' only once the button is made visible.
    ''' </summary>
    Private Sub BtDescarregaManual(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DownloadCircle16_16)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Keeps the caption, unlike most subs here. Buttons whose whole template is this name start
    ''' hidden by ApplyDefaultStyles.
    ''' </summary>
    Private Sub BtManualIconPequeno(ByVal c As Button)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.BookLineal)
        c.BackgroundImageLayout = ImageLayout.None
        ' Caption before image, with the caption left-aligned and the image right-aligned, places
        ' text and icon at opposite ends.
        c.TextImageRelation = TextImageRelation.TextBeforeImage
        c.ImageAlign = ContentAlignment.MiddleRight
        c.TextAlign = ContentAlignment.MiddleLeft
    End Sub

    ''' <summary>
    ''' Same icon as BtReportExcel_Style, which additionally fixes a 20 by 20 size.
    ''' </summary>
    Private Sub BtExcel_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Excel25_25)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub


    ''' <summary>
    ''' Print fixes a 25 by 25 size; PrintOnGrid below leaves the size alone so grid cells decide
    ''' it.
    ''' </summary>
    Private Sub Print(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Imprimir2020)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub
    Private Sub PrintOnGrid(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Imprimir2020)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' The white background is set before the icon so the transparent default does not show through
    ''' behind it.
    ''' </summary>
    Private Sub Sync(ByVal c As Button)
        c.Text = ""
        c.BackColor = Color.White
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SyncTabela24_24)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New System.Drawing.Size(25, 25)
    End Sub

    ''' <summary>
    ''' Black Trebuchet MS at 8.25 points; caption, size and cursor are unchanged.
    ''' </summary>
    Private Sub BtReport_Style(ByVal c As Button)
        c.ForeColor = Color.Black
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    ''' <summary>
    ''' Same font as BtReport_Style, plus a hand cursor and a 42 by 25 size, but no text colour.
    ''' </summary>
    Private Sub Report(ByVal c As Button)
        c.Cursor = Cursors.Hand
        c.Size = New System.Drawing.Size(42, 25)
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub

    ''' <summary>
    ''' Borderless button on a light grey (229, 229, 229) face.
    ''' </summary>
    Private Sub BtConfigurar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Configurar)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BorderStyle = BorderStyle.None
        c.BackColor = Color.FromArgb(229, 229, 229)
    End Sub

    ''' <summary>
    ''' A 25 by 25 white button with the permissions icon.
    ''' </summary>
    Private Sub BtSettings_Style(ByVal c As Button)
        c.Text = ""
        c.BackColor = System.Drawing.Color.White
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.GerirPermissoes)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' White text with no border; the background colour is left to the default or to other subs.
    ''' </summary>
    Private Sub ReportExcel(ByVal c As Button)
        c.Cursor = Cursors.Hand
        c.BorderStyle = BorderStyle.None
        c.ForeColor = Color.White
        c.Size = New System.Drawing.Size(42, 25)
    End Sub
    ''' <summary>
    ''' A 97 by 29 size fits a wide export image that replaces the cleared caption.
    ''' </summary>
    Private Sub BtExportarDados(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Exportar)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(97, 29)
    End Sub

    ''' <summary>
    ''' A 20 by 20 button around the 25 by 25 Excel icon, so Center layout trims the edges.
    ''' </summary>
    Private Sub BtReportExcel_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Excel25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Resets to a bold blue-on-white Standard button at 23 by 25, overriding the defaults' Flat
    ''' style and font.
    ''' </summary>
    Private Sub Standard(ByVal c As Button)
        c.BackColor = Color.White
        c.Font = New System.Drawing.Font("Tahoma", 8.25F, FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Color.Blue
        c.Size = New Size(23, 25)
        c.FlatStyle = FlatStyle.Standard
        ' Clears CustomStyle, which drops any style name the button carried into this call.
        c.CustomStyle = ""
    End Sub
    ''' <summary>
    ''' Paired with AlertGravarAnimado: the two share colours and rounding and differ only in the
    ''' image, so switching between them changes just the icon.
    ''' </summary>
    Private Sub BtGravarAnimadoInativo(ByVal c As Button)
        c.BackColor = Color.LightGray
        c.VisualEffect = New BorderRadiusVisualEffect(4)
        c.ForeColor = Color.White
        ' Removes any icon left by an earlier save style.
        c.BackgroundImage = Nothing
    End Sub
    ''' <summary>
    ''' Same rounded light grey face and white text as BtGravarAnimadoInativo, with the animated
    ''' save image added.
    ''' </summary>
    Private Sub AlertGravarAnimado(ByVal c As Button)
        c.BackColor = Color.LightGray
        c.VisualEffect = New BorderRadiusVisualEffect(4)
        c.ForeColor = Color.White
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Save_Animado)
    End Sub
    ''' <summary>
    ''' Swaps only the image, keeping caption, size and colours, so it can overlay whichever save
    ''' style ran before.
    ''' </summary>
    Private Sub AlertGravar(ByVal c As Button)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Save20_20Vermelho)
    End Sub
    ''' <summary>
    ''' Matches BtGravarGrandeInativo's 72 by 29 size, so it can replace that style in place.
    ''' </summary>
    Private Sub AlertGravarGrande(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SaveGrandeVermelho)
        c.Size = New Size(72, 29)
    End Sub
    ''' <summary>
    ''' Red face with white text; the caption and image are left as they were.
    ''' </summary>
    Private Sub AlertGravarComTexto(ByVal c As Button)
        c.BackColor = Color.Red
        c.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' A 25 by 25 date-picker button.
    ''' </summary>
    Private Sub EscolherData(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.EscolherData)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' Unlike most icon subs, the caption is kept, so any text draws over the icon.
    ''' </summary>
    Private Sub EditOnGrid(ByVal c As Button)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.EditarOnGrid)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    ''' <summary>
    ''' A white flat border keeps the frame invisible on white backgrounds.
    ''' </summary>
    Private Sub EditOnGridLapisVermelho(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.EditPencilRedNG25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderColor = Color.White
    End Sub
    ''' <summary>
    ''' A 25 by 25 button with a centred image icon.
    ''' </summary>
    Private Sub AdicionarImagem(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Animation25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    Private Sub btn_Zip(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Zip25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' Ativar and PreVisualizar share the 25 by 25 centred-icon shape.
    ''' </summary>
    Private Sub Ativar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Activate25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub
    Private Sub PreVisualizar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Preview25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub
    Private Sub BtOlhoVisualizar_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.VisualizarOnGrid)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    Private Sub BtLupaMaisDetalhes_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LupaMaisDetalhes)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    Private Sub BtLupaMenosDetalhes_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LupaMenosDetalhes)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    ''' <summary>
    ''' Pesquisar and BtPesquisar set the same icon and size; BtPesquisar also forces a white face.
    ''' </summary>
    Private Sub Pesquisar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Pesquisar25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub
    ''' <summary>
    ''' The icon is set first; SetFlatButton then clears the caption, centres the icon and sizes the
    ''' button. The two steps touch different properties, so their order does not matter.
    ''' </summary>
    Private Sub BtReload_Style(ByVal c As Button)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Refresh20_20)
        ' The arguments 20, 20 give a 20 by 20 button.
        SetFlatButton(c, 20, 20)
    End Sub


    ''' <summary>
    ''' The white face replaces the transparent default.
    ''' </summary>
    Private Sub BtPesquisar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Pesquisar25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
        c.BackColor = Color.White
    End Sub


    ''' <summary>
    ''' Same refresh icon as BtReload_Style but with no size, so the button keeps its existing size.
    ''' </summary>
    Private Sub BtnRecalculaPropostaCriterios(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Refresh20_20)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' 21 by 21 matches the broom icon exactly; BtLimpar below pads it to 25 by 25.
    ''' </summary>
    Private Sub BtLimpar_Small(c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Vassoura21_21)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(21, 21)
    End Sub

    Private Sub BtLimpar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Vassoura21_21)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' Sim_Style and Nao_Style share a 31 by 20 size so they line up side by side.
    ''' </summary>
    Private Sub Sim_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Sim)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(31, 20)
    End Sub

    ''' <summary>
    ''' Same shape as Sim_Style with the other icon.
    ''' </summary>
    Private Sub Nao_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Nao)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(31, 20)
    End Sub

    Private Sub BtInterrogacao(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ImageInterrotacao)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' The BtLetra subs use two sizes: 20 by 20 for A, C, D, RGPD, E20, F, I, S, T and V, and 23 by
    ''' 25 for E, H, M, N, R, CT and J. P, W and EA keep their existing size.
    ''' </summary>
    Private Sub BtLetraA(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraA)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraC(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraC)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraD(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraD)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub
    Private Sub BtLetraERGPD(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraRGPD)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub
    ''' <summary>
    ''' BtLetraE uses the 23 by 25 size; BtLetraE20 below uses the same icon at 20 by 20.
    ''' </summary>
    Private Sub BtLetraE(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraE)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub
    Private Sub BtLetraE20(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraE)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraF(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraF)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraH(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraH)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub

    Private Sub BtLetraI(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraI)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Pairs a blue-background letter icon with the same #047792 face colour, so the icon blends
    ''' into the button.
    ''' </summary>
    Private Sub BtLetraIFundoAzul(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraIFundoAzul)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = ColorTranslator.FromHtml("#047792")
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraM(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraM)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub

    Private Sub BtLetraN(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraN)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub

    ''' <summary>
    ''' No size is set, unlike most letter buttons.
    ''' </summary>
    Private Sub BtLetraP(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraP)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    ''' <summary>
    ''' The face colour matches the icon background, as in BtLetraIFundoAzul, but no size is set.
    ''' </summary>
    Private Sub BtLetraPFundoAzul(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraPFundoAzul)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = ColorTranslator.FromHtml("#047792")
    End Sub

    Private Sub BtLetraR(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraR)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub

    Private Sub BtLetraS(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraS)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraT(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraT)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraCT(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraCT)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub

    Private Sub BtLetraV(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraV)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    Private Sub BtLetraW(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraW)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub
    ''' <summary>
    ''' No size is set, like BtLetraP and BtLetraW.
    ''' </summary>
    Private Sub BtLetraEA(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraEA)
        c.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtLetraJ(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.LetraJ)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(23, 25)
    End Sub

    ''' <summary>
    ''' Transparent face and hover colour with zero border make the icon look as if it sits directly
    ''' on the parent.
    ''' </summary>
    Private Sub BtExpand(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MaisColagemFlat)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Icon-only menu button with a white flat border.
    ''' </summary>
    Private Sub BtDetalhesFlat_Style(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MenuCini30_30)
        c.BackgroundImageLayout = ImageLayout.Center
        c.FlatAppearance.BorderColor = Color.White
    End Sub

    Private Sub BtLeftArrow(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SetaEsquerda25_25)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub BtCollapse(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MenusMINi16_16)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' SimOnGrid and NaoOnGrid keep the caption and size and make the button borderless with no
    ''' hover colour.
    ''' </summary>
    Private Sub SimOnGrid(ByVal c As Button)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Sim)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub NaoOnGrid(ByVal c As Button)
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Nao)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Unread-mail pairs: BtMensagens, BtMensagensPorLer and BtEMailWarning share every property
    ''' but the icon, so switching between them changes only the picture. Transparent hover and
    ''' press colours suppress any highlight.
    ''' </summary>
    Private Sub BtMensagens(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Mensagens)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.MouseDownBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Same properties as BtMensagens with the unread-messages icon.
    ''' </summary>
    Private Sub BtMensagensPorLer(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MensagensPorLer)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.MouseDownBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(20, 20)
    End Sub
    ''' <summary>
    ''' Same properties as BtMensagens with the warning icon.
    ''' </summary>
    Private Sub BtEMailWarning(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.EMailWarning)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.Transparent
        c.FlatAppearance.MouseDownBackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(20, 20)

    End Sub

    ''' <summary>
    ''' The message and contact action buttons below share the 25 by 25 centred-icon shape.
    ''' </summary>
    Private Sub BtMensagensNova(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MensagemNova)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    Private Sub BtMensagensApagar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.MensagemApagar)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    Private Sub BtContactosAdicionar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ContactosAdicionar)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    Private Sub BtContactosRemover(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ContactosRemover)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(25, 25)
    End Sub

    ''' <summary>
    ''' BtBarraExpand and BtBarraCollapse differ only in the icon, which keeps toggling between them
    ''' stable at 18 by 18.
    ''' </summary>
    Private Sub BtBarraExpand(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.ExpandBarra)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(18, 18)
    End Sub

    Private Sub BtBarraCollapse(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.CollapseBarra)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(18, 18)
    End Sub

    ''' <summary>
    ''' Exit and avatar buttons keep their existing size and get a transparent, borderless face.
    ''' </summary>
    Private Sub BtSair(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.BtSair)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    Private Sub BtAvatar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.BtAvatar)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.BorderSize = 0
    End Sub

    ''' <summary>
    ''' Solid-colour text buttons. The BTFlatFundo subs share white bold 8.25-point Arial text and a
    ''' zero border, and differ only in background colour.
    ''' </summary>
    Private Sub BTFlatFundoAzulClaro(ByVal c As Button)
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.BackColor = Color.CornflowerBlue
        c.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.FlatAppearance.BorderSize = 0
        c.ForeColor = Color.White
    End Sub
    ''' <summary>
    ''' The green face comes from the HTML hex string #00b701.
    ''' </summary>
    Private Sub BTFlatFundoVerde(ByVal c As Button)
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.BackColor = ColorTranslator.FromHtml("#00b701")
        c.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.FlatAppearance.BorderSize = 0
        c.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Normal, hover and pressed colours are all #047792, so the button does not change on hover or
    ''' click.
    ''' </summary>
    Private Sub BtNaBarraPerfil(ByVal c As Button)
        c.FlatAppearance.MouseOverBackColor = ColorTranslator.FromHtml("#047792")
        c.FlatAppearance.MouseDownBackColor = ColorTranslator.FromHtml("#047792")
        c.BackColor = ColorTranslator.FromHtml("#047792")

    End Sub

    ''' <summary>
    ''' The four double-arrow subs share light grey hover, dark grey press, zero border and 18 by 18
    ''' size; only the icon differs.
    ''' </summary>
    Private Sub BtSetaDuplaAbaixo(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SetaDuplaAbaixo)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.LightGray
        c.FlatAppearance.MouseDownBackColor = Color.DarkGray
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(18, 18)

    End Sub

    Private Sub BtSetaDuplaAcima(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SetaDuplaAcima)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.LightGray
        c.FlatAppearance.MouseDownBackColor = Color.DarkGray
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(18, 18)
    End Sub

    ''' <summary>
    ''' Same as BtSetaDuplaAbaixo with the black down-arrow icon.
    ''' </summary>
    Private Sub BtSetaDuplaAbaixoFundoPreto(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SetaDownPretoNovo)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.LightGray
        c.FlatAppearance.MouseDownBackColor = Color.DarkGray
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(18, 18)

    End Sub
    Private Sub BtSetaDuplaAcimaFundoPreto(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.SetaUpPretoNovo)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.Transparent
        c.FlatAppearance.MouseOverBackColor = Color.LightGray
        c.FlatAppearance.MouseDownBackColor = Color.DarkGray
        c.FlatAppearance.BorderSize = 0
        c.Size = New Size(18, 18)
    End Sub
    ''' <summary>
    ''' Switches back to Standard style on a white face, undoing the Flat style the default
    ''' BtSoTexto branch sets.
    ''' </summary>
    Private Sub BtDescarregar(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.DownLoadGZ)
        c.BackgroundImageLayout = ImageLayout.Center
        c.BackColor = Color.White
        c.FlatStyle = FlatStyle.Standard
    End Sub


    ''' <summary>
    ''' Red-orange face (255, 58, 25) with the shared white bold Arial text of the BTFlatFundo
    ''' group.
    ''' </summary>
    Private Sub BTFlatFundoVermelho(ByVal c As Button)

        c.BackgroundImageLayout = ImageLayout.Stretch
        c.BackColor = Color.FromArgb(255, 58, 25)
        c.Font = New System.Drawing.Font("Arial", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        c.FlatAppearance.BorderSize = 0
        c.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' Orange face (255, 128, 0); everything else matches BTFlatFundoVermelho.
    ''' </summary>
    Private Sub BTFlatFundoLaranja(ByVal c As Button)
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.BackColor = Color.FromArgb(255, 128, 0)
        c.Font = New System.Drawing.Font("Arial", 8.25!, FontStyle.Bold, GraphicsUnit.Point, CType(0, Byte))
        c.FlatAppearance.BorderSize = 0
        c.ForeColor = Color.White
    End Sub


    ''' <summary>
    ''' BtLeft and BtRight are the same 20 by 20 shape with mirrored icons.
    ''' </summary>
    Private Sub BtLeft(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.FlatLeft)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub
    Private Sub BtRight(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.FlatRight)
        c.BackgroundImageLayout = ImageLayout.Center
        c.Size = New Size(20, 20)
    End Sub

    ''' <summary>
    ''' Stretch layout scales the calendar icon to the 20 by 20 button rather than cropping it.
    ''' </summary>
    Private Sub BtCalender(ByVal c As Button)
        c.Text = ""
        c.BackgroundImage = MyResources.GetIcon(MyResourcesIcons.Calendario)
        c.BackgroundImageLayout = ImageLayout.Stretch
        c.Size = New Size(20, 20)
    End Sub
    ''' <summary>
    ''' The size-only subs Size22, Size20 and Size21 can be combined with icon subs that leave the
    ''' size alone.
    ''' </summary>
    Private Sub Size22(ByVal c As Button)
        c.Size = New Size(22, 22)
    End Sub


    Private Sub Size20(ByVal c As Button)
        c.Size = New Size(20, 20)
    End Sub


    Private Sub Size21(ByVal c As Button)
        c.Size = New Size(21, 21)
    End Sub

    ''' <summary>
    ''' Shared helper for flat icon buttons: it clears the caption, centres the background and sets
    ''' the size. Callers set the icon themselves.
    ''' </summary>
    Private Sub SetFlatButton(c As Button, height As Integer, width As Integer)
        c.Text = ""
        c.BackgroundImageLayout = ImageLayout.Center
        ' New Size reads its first argument as the width and its second as the height, so the
        ' value passed as height becomes the width.
        c.Size = New Size(height, width)
    End Sub
End Class
