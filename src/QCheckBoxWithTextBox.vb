' Shows one answer option as a check box, with a free-text box. PopulateForm loads the option and
' any saved answer and sizes the control. It then hooks CheckedChanged, which keeps the text box
' read-only unless free text is accepted and the box is checked.
Imports InovarDal.QuestionariosCommonObjects
Imports InovarMais.Core.Web

Public Class QCheckBoxWithTextBox
    Inherits UserControlBase

    Dim ShowTxtExtra As Boolean = False

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    Sub PopulateForm(p As QOpcaoResposta, valor As QResposta)

        ShowTxtExtra = p.AceitaTextoLivre
        txtExtra.Visible = ShowTxtExtra

        cbxValor.Text = p.Valor

        If valor Is Nothing Then
            cbxValor.Checked = False
            txtExtra.Text = ""
            txtExtra.ReadOnly = True
        Else
            cbxValor.Checked = True
            txtExtra.Text = valor.ValorTextoLivre
            txtExtra.ReadOnly = False
        End If

        cbxValor.AutoSize = False
        Dim textSize As System.Drawing.Size = System.Windows.Forms.TextRenderer.MeasureText(cbxValor.Text, cbxValor.Font)
        ' Pads the measured text by 30 pixels for the box glyph, e.g. text 70 wide gives a width
        ' of 100.
        cbxValor.Width = textSize.Width + 30

        Me.Width = If(ShowTxtExtra, Me.Width, cbxValor.Width)

        ' The handler is attached after Checked is set, so loading the saved state does not
        ' trigger it.
        AddHandler cbxValor.CheckedChanged, AddressOf cbxlDados_ItemCheck

    End Sub

    Private Sub cbxlDados_ItemCheck(sender As Object, e As EventArgs)

        txtExtra.ReadOnly = Not ShowTxtExtra OrElse Not cbxValor.Checked

    End Sub
End Class
