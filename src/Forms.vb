' Defines two style classes for Gizmox WebGUI controls, one for labels and one for link labels,
' each built on a generic base style typed to its control and exposed through IStyle. Each class
' overrides ApplyDefaultStyles with a baseline look and keeps private helpers that set font,
' alignment, colors, border and padding on the control passed in. Most helpers write fixed values,
' while Bold, Italic and Size7_75 rebuild the label's current font. Several helpers run another
' helper first and then overwrite one property, so the later assignment wins. The public Apply and
' ForceApply only forward the control to the base class.
Imports InovarAlunos.EmbeddedResources
Imports InovarMais.Core.Web.Style
Imports Gizmox.WebGUI.Common.Resources
Imports InovarResources = InovarAlunos.EmbeddedResources.MyResources

''' <summary>
''' Styles labels. Because LinkLabel derives from Label, link labels can also reach this class's
''' defaults.
''' </summary>
Public Class LabelStyler
    Inherits InovarMais.Core.Web.Style.BaseStyle(Of Gizmox.WebGUI.Forms.Label)
    Implements InovarMais.Core.Web.Style.IStyle

    ''' <summary>
    ''' Changes only one case: a LinkLabel whose text equals "Manual" is hidden. Plain labels and
    ''' link labels with any other text keep all their properties.
    ''' </summary>
    Protected Overrides Sub ApplyDefaultStyles(c As Gizmox.WebGUI.Forms.Label)
        If TypeOf c Is Gizmox.WebGUI.Forms.LinkLabel AndAlso c.Text = "Manual" Then
            c.Visible = False
        End If
    End Sub

#Region "Mine"
    ''' <summary>
    ''' Sets only the text color to blue and leaves font, alignment and border unchanged.
    ''' </summary>
    Private Sub Normal(c As Gizmox.WebGUI.Forms.Label)
        c.ForeColor = Drawing.Color.Blue
    End Sub
    ''' <summary>
    ''' Dark, bold, left-aligned text at 8.25 points with no border. Every Font here is built in
    ''' points with character set 0.
    ''' </summary>
    Private Sub LegendasCEduPergunta(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Header cell look: black bold centered text on light gray (229 on each RGB channel) with a
    ''' silver border. The nested CType round-trips 229 through Byte, so the value stays 229. Any
    ''' value above 255 would fail at the Byte step.
    ''' </summary>
    Private Sub DataGridViewHeaderNew(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.ForeColor = Drawing.Color.Black
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.BackColor = Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(229, Byte), Integer))
        c.BorderStyle = 1
        c.BorderColor = Drawing.Color.Silver
    End Sub
    ''' <summary>
    ''' Same layout as DataGridViewHeaderNew, but with blue text on a lighter gray (240 per
    ''' channel). It leaves BorderColor as it was.
    ''' </summary>
    Private Sub DataGridViewHeader(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.ForeColor = Drawing.Color.Blue
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.BackColor = Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        c.BorderStyle = 1
    End Sub
    ''' <summary>
    ''' Applies the full header style first and then overrides only the alignment. Reversing the two
    ''' calls would let DataGridViewHeader reset the text to centered.
    ''' </summary>
    Private Sub DataGridViewHeaderLeft(c As Gizmox.WebGUI.Forms.Label)
        DataGridViewHeader(c)
        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
    End Sub
    ''' <summary>
    ''' Composes two helpers. For example, a label ends up in middle-left gray Trebuchet MS at 7.75
    ''' points and italic, because Size7_75 replaces both the size and the style set by
    ''' TemporarioLegendasLeft.
    ''' </summary>
    Private Sub TemporarioLegendasSmaller(c As Gizmox.WebGUI.Forms.Label)
        TemporarioLegendasLeft(c)
        Size7_75(c)
    End Sub

    ''' <summary>
    ''' Caption style: right-aligned, regular 8.25 point text in mid gray (#878787) with no border.
    ''' The Left, Center and Header variants below differ from it only in alignment.
    ''' </summary>
    Private Sub TemporarioLegendas(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleRight
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Like TemporarioLegendas, but uses bold Tahoma at 9 points instead of the regular 8.25 point
    ''' font.
    ''' </summary>
    Private Sub TemporarioLegendasProcesso(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleRight
        c.Font = New Drawing.Font("Tahoma", 9, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    Private Sub TemporarioLegendasLeft(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    Private Sub TemporarioLegendasCenter(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Top-left italic caption in the shared gray. Top alignment keeps text anchored to the top
    ''' when it spans several lines.
    ''' </summary>
    Private Sub TemporarioLegendasTopLeftItalic(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.TopLeft
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Italic, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Smaller (7.25 point) italic caption in the shared gray, aligned top-center.
    ''' </summary>
    Private Sub TemporarioLegendasCenterItalicSmall(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.TopCenter
        c.Font = New Drawing.Font("Trebuchet MS", 7.25, Drawing.FontStyle.Italic, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Left caption made italic. Italic keeps the family and size that TemporarioLegendasLeft just
    ''' set, so the result is italic Trebuchet MS at 8.25 points.
    ''' </summary>
    Private Sub TemporarioLegendasLeftItalic(c As Gizmox.WebGUI.Forms.Label)
        TemporarioLegendasLeft(c)
        Italic(c)
    End Sub
    ''' <summary>
    ''' Rebuilds the font from the label's current family name and point size with the style
    ''' replaced by Italic. Any bold or underline already on the font is dropped, not combined.
    ''' </summary>
    Private Sub Italic(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font(c.Font.FontFamily.Name, c.Font.SizeInPoints, Drawing.FontStyle.Italic, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    ''' <summary>
    ''' Keeps only the current family name and sets the size to 7.75 points and the style to Italic.
    ''' Size and style from earlier helpers are discarded.
    ''' </summary>
    Private Sub Size7_75(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font(c.Font.FontFamily.Name, 7.75, Drawing.FontStyle.Italic, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    ''' <summary>
    ''' Same values as TemporarioLegendasCenter.
    ''' </summary>
    Private Sub TemporarioLegendasHeader(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Right-aligned regular caption that leaves ForeColor untouched, so the label keeps whatever
    ''' color it already had.
    ''' </summary>
    Private Sub TemporarioLegendasNoColor(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleRight
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Sets font, gray color and border but not alignment, so the label's existing TextAlign stays.
    ''' </summary>
    Private Sub LegendasFonteECor(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Changes only the text color, to a darker gray (#595959) than the #878787 caption gray.
    ''' </summary>
    Private Sub LegendaCinzentoEscuro(c As Gizmox.WebGUI.Forms.Label)
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#595959")
    End Sub
    ''' <summary>
    ''' Very small 6 point centered text. Color and border are left as they are.
    ''' </summary>
    Private Sub Legendas6(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.Font = New Drawing.Font("Trebuchet MS", 6, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    ''' <summary>
    ''' These font-only helpers (sizes 6.75 to 10, regular or bold) replace only the Font. Color,
    ''' alignment and border stay as set before.
    ''' </summary>
    Private Sub LegendasBold7(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 7.5, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    Private Sub LegendasBold8(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    Private Sub Legendas6e75(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 6.75, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))

    End Sub
    Private Sub Legendas8(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
    Private Sub Legendas9(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 9, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))

    End Sub
    Private Sub LegendasBold9(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 9, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))

    End Sub
    Private Sub LegendasBold10(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 10, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))

    End Sub
    Private Sub LegendasCorPreto(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Bordered variant in Tahoma with a dark gray border and 4 pixels of left padding. The padding
    ''' keeps the text off the left border line.
    ''' </summary>
    Private Sub LegendasCorPretoComBorder(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Tahoma", 8.25, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BorderColor = Drawing.Color.DarkGray
        c.BorderStyle = 1
        c.Padding = New Gizmox.WebGUI.Forms.Padding(4, 0, 0, 0)
    End Sub
    ''' <summary>
    ''' Bold 9.25 point text with no border. The color is left unchanged.
    ''' </summary>
    Private Sub LegendasLetrasMaiores(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 9.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Same font as LegendasLetrasMaiores, plus the shared #878787 caption gray.
    ''' </summary>
    Private Sub LegendasLetrasMaioresCorCastanhoEscuro(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 9.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.BorderStyle = 0
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#878787")
    End Sub
    Private Sub LegendasTamanhoLetra10(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 10, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Large centered bold heading at 14 points in black with no border.
    ''' </summary>
    Private Sub LegendasTamanhoLetra14Bold(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 14, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.ForeColor = Drawing.Color.Black
        c.BorderStyle = 0
    End Sub
    Private Sub AlinhaTextoEsquerda(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
    End Sub
    Private Sub AlinhaTextoCentro(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
    End Sub
    ''' <summary>
    ''' Sets the background to #F1F1F1, the same fill the TemporarioDGHeader family uses.
    ''' </summary>
    Private Sub LabelComFundo(c As Gizmox.WebGUI.Forms.Label)
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
        c.BorderStyle = 0
    End Sub

    Private Sub LabelFundoCinzento(c As Gizmox.WebGUI.Forms.Label)
        c.BackColor = Drawing.ColorTranslator.FromHtml("#d5d5d5")
        c.BorderStyle = 0
    End Sub
    Private Sub LabelFundoBranco(c As Gizmox.WebGUI.Forms.Label)
        c.BackColor = Drawing.Color.White
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Blue-toned text (#28517A) with a dark gray border. Font and alignment are untouched.
    ''' </summary>
    Private Sub LabelData(c As Gizmox.WebGUI.Forms.Label)
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#28517A")
        c.BorderColor = Drawing.Color.DarkGray
        c.BorderStyle = 1
    End Sub
    ''' <summary>
    ''' Grid header look: bold black centered text on #F1F1F1 with a white border. 8.25! is a Single
    ''' literal with the same value the other helpers pass.
    ''' </summary>
    Private Sub TemporarioDGHeader(c As Gizmox.WebGUI.Forms.Label)

        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
        c.BorderColor = Drawing.Color.White
        c.BorderStyle = 1
    End Sub
    ''' <summary>
    ''' Same as TemporarioDGHeader except the text is regular weight and left-aligned.
    ''' </summary>
    Private Sub TemporarioDGHeaderRegularLeft(c As Gizmox.WebGUI.Forms.Label)

        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
        c.BorderColor = Drawing.Color.White
        c.BorderStyle = 1
    End Sub
    Private Sub TemporarioDGHeaderRegularCenter(c As Gizmox.WebGUI.Forms.Label)

        c.TextAlign = Drawing.ContentAlignment.MiddleCenter
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
        c.BorderColor = Drawing.Color.White
        c.BorderStyle = 1
    End Sub
    ''' <summary>
    ''' Left-aligned bold header with 5 pixels of left padding. The padding stops the text from
    ''' touching the white border that TemporarioDGHeaderLeft draws flush.
    ''' </summary>
    Private Sub TemporarioDGHeaderAval(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
        c.BorderColor = Drawing.Color.White
        c.BorderStyle = 1
        c.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
    End Sub
    Private Sub TemporarioDGHeaderLeft(c As Gizmox.WebGUI.Forms.Label)
        c.TextAlign = Drawing.ContentAlignment.MiddleLeft
        c.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.BackColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
        c.BorderColor = Drawing.Color.White
        c.BorderStyle = 1
    End Sub
    ''' <summary>
    ''' Thin light gray (#d5d5d5) border with an explicit width of 1. Text settings are untouched.
    ''' </summary>
    Private Sub LabelBorderCinzaSuave(c As Gizmox.WebGUI.Forms.Label)
        c.BorderColor = Drawing.ColorTranslator.FromHtml("#d5d5d5")
        c.BorderStyle = 1
        c.BorderWidth = 1
    End Sub
    ''' <summary>
    ''' These border-only helpers change just BorderColor and BorderStyle.
    ''' </summary>
    Private Sub SoBorder(c As Gizmox.WebGUI.Forms.Label)
        c.BorderColor = Drawing.Color.DarkGray
        c.BorderStyle = 1
    End Sub
    Private Sub SoBorderBranco(c As Gizmox.WebGUI.Forms.Label)
        c.BorderStyle = 1
        c.BorderColor = Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Warning text: bold 8.25 point maroon with no border.
    ''' </summary>
    Private Sub LblAviso(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Maroon
        c.BorderStyle = 0

    End Sub
    ''' <summary>
    ''' Runs LblAviso and then overwrites its maroon with dark red. The call must come first, or
    ''' LblAviso would restore maroon.
    ''' </summary>
    Private Sub LblAvisoDarkRed(c As Gizmox.WebGUI.Forms.Label)
        LblAviso(c)
        c.ForeColor = Drawing.Color.DarkRed
    End Sub
    ''' <summary>
    ''' The two TituloBold helpers share bold black 8.25 point text and differ only in left padding,
    ''' 5 versus 10 pixels.
    ''' </summary>
    Private Sub TituloBoldEPaddingEsquerda5(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        c.BorderStyle = 0
    End Sub
    Private Sub TituloBoldEPaddingEsquerda10(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font("Trebuchet MS", 8.25, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
        c.ForeColor = Drawing.Color.Black
        c.Padding = New Gizmox.WebGUI.Forms.Padding(10, 0, 0, 0)
        c.BorderStyle = 0
    End Sub
    ''' <summary>
    ''' Sets the text to #F1F1F1, the same near-white used as the background in LabelComFundo and
    ''' the grid headers.
    ''' </summary>
    Private Sub TextoCorBranca(c As Gizmox.WebGUI.Forms.Label)
        c.ForeColor = Drawing.ColorTranslator.FromHtml("#F1F1F1")
    End Sub
    ''' <summary>
    ''' Bold and BlackText touch different properties (Font and ForeColor), so their order does not
    ''' change the result.
    ''' </summary>
    Private Sub BlackTextAndBold(c As Gizmox.WebGUI.Forms.Label)
        Bold(c)
        BlackText(c)
    End Sub
    Private Sub BlackText(c As Gizmox.WebGUI.Forms.Label)
        c.ForeColor = Drawing.Color.Black
    End Sub

    ''' <summary>
    ''' Like Italic, rebuilds the current family and size with only Bold, dropping any italic
    ''' already set.
    ''' </summary>
    Private Sub Bold(c As Gizmox.WebGUI.Forms.Label)
        c.Font = New Drawing.Font(c.Font.FontFamily.Name, c.Font.SizeInPoints, Drawing.FontStyle.Bold, Drawing.GraphicsUnit.Point, CType(0, Byte))
    End Sub
#End Region

    ''' <summary>
    ''' Shadows the base Apply and implements IStyle.Apply, so calls through IStyle come here and
    ''' then forward the control unchanged. Calls made through a base-typed reference skip this
    ''' member.
    ''' </summary>
    Public Shadows Sub Apply(ByVal c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
        MyBase.Apply(c)
    End Sub

    ''' <summary>
    ''' Shadowing pass-through to the base ForceApply. It adds no behavior of its own.
    ''' </summary>
    Public Shadows Sub ForceApply(ByVal c As Gizmox.WebGUI.Forms.Control)
        MyBase.ForceApply(c)
    End Sub

End Class

''' <summary>
''' Styles link labels through the same base class, with the link color set alongside the text
''' color.
''' </summary>
Public Class LinkLinkLabelStyler
    Inherits InovarMais.Core.Web.Style.BaseStyle(Of Gizmox.WebGUI.Forms.LinkLabel)
    Implements InovarMais.Core.Web.Style.IStyle

    ''' <summary>
    ''' Makes both LinkColor and ForeColor blue, so the link and its text match.
    ''' </summary>
    Protected Overrides Sub ApplyDefaultStyles(c As Gizmox.WebGUI.Forms.LinkLabel)
        c.LinkColor = Drawing.Color.Blue
        c.ForeColor = Drawing.Color.Blue
    End Sub

    ''' <summary>
    ''' Red link and text, overriding the blue defaults.
    ''' </summary>
    Private Sub AlertGravar(c As Gizmox.WebGUI.Forms.LinkLabel)
        c.LinkColor = Drawing.Color.Red
        c.ForeColor = Drawing.Color.Red
    End Sub
    ''' <summary>
    ''' Turns the link into an 18 by 18 pixel info icon. Clearing Text leaves only the centered
    ''' image, and the fixed size fits the icon.
    ''' </summary>
    Private Sub Info(c As Gizmox.WebGUI.Forms.LinkLabel)
        c.Image = InovarResources.GetIcon(MyResourcesIcons.Info)
        c.ImageAlign = Drawing.ContentAlignment.MiddleCenter
        c.Size = New Drawing.Size(18, 18)
        c.Text = ""
    End Sub
    Private Sub DarkGray(c As Gizmox.WebGUI.Forms.LinkLabel)
        ' Builds a dark gray with 46 in each channel. CType to Byte would fail for values above
        ' 255, and the Byte values widen back to Integer for FromArgb.
        Dim c3 As Drawing.Color = Drawing.Color.FromArgb(CType((CType(46, Integer)), Byte), CType((CType(46, Integer)), Byte), CType((CType(46, Integer)), Byte))
        c.LinkColor = c3
        c.ForeColor = c3
    End Sub

    ''' <summary>
    ''' Same pass-through as in LabelStyler: the IStyle.Apply entry point forwards the control to
    ''' the base class.
    ''' </summary>
    Public Shadows Sub Apply(ByVal c As Gizmox.WebGUI.Forms.Control) Implements InovarMais.Core.Web.Style.IStyle.Apply
        MyBase.Apply(c)
    End Sub

    ''' <summary>
    ''' Forwards to the base ForceApply. The shadowing member adds no logic.
    ''' </summary>
    Public Shadows Sub ForceApply(ByVal c As Gizmox.WebGUI.Forms.Control)
        MyBase.ForceApply(c)
    End Sub

End Class
