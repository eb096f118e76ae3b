<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP032
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkMediaCursoDecLei139 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNovoModelo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNovoModeloPAFC = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAnterior2016 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkModeloAPartir2022 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtExcel = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkDigitosValidadeCC = New Gizmox.WebGUI.Forms.CheckBox()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(296, 262)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'chkMediaCursoDecLei139
        '
        Me.chkMediaCursoDecLei139.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMediaCursoDecLei139.CustomTemplate = "TemporarioCheckBox"
        Me.chkMediaCursoDecLei139.ForeColor = System.Drawing.Color.Blue
        Me.chkMediaCursoDecLei139.Location = New System.Drawing.Point(8, 189)
        Me.chkMediaCursoDecLei139.Name = "chkMediaCursoDecLei139"
        Me.chkMediaCursoDecLei139.Size = New System.Drawing.Size(313, 24)
        Me.chkMediaCursoDecLei139.TabIndex = 5
        Me.chkMediaCursoDecLei139.Text = "Média de curso (DL 139)"
        Me.ToolTip1.SetToolTip(Me.chkMediaCursoDecLei139, "Média de Curso sem a disciplina de Educação Física")
        '
        'chkNovoModelo
        '
        Me.chkNovoModelo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNovoModelo.CustomTemplate = "TemporarioCheckBox"
        Me.chkNovoModelo.ForeColor = System.Drawing.Color.Blue
        Me.chkNovoModelo.Location = New System.Drawing.Point(8, 108)
        Me.chkNovoModelo.Name = "chkNovoModelo"
        Me.chkNovoModelo.Size = New System.Drawing.Size(313, 26)
        Me.chkNovoModelo.TabIndex = 5
        Me.chkNovoModelo.Text = "Modelo a partir de 2016"
        Me.ToolTip1.SetToolTip(Me.chkNovoModelo, "Modelo a partir de 2016")
        Me.chkNovoModelo.Visible = False
        '
        'chkNovoModeloPAFC
        '
        Me.chkNovoModeloPAFC.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNovoModeloPAFC.CustomTemplate = "TemporarioCheckBox"
        Me.chkNovoModeloPAFC.ForeColor = System.Drawing.Color.Blue
        Me.chkNovoModeloPAFC.Location = New System.Drawing.Point(8, 84)
        Me.chkNovoModeloPAFC.Name = "chkNovoModeloPAFC"
        Me.chkNovoModeloPAFC.Size = New System.Drawing.Size(313, 23)
        Me.chkNovoModeloPAFC.TabIndex = 5
        Me.chkNovoModeloPAFC.Text = "Modelo a partir de 2021 (ou PAFC)"
        Me.ToolTip1.SetToolTip(Me.chkNovoModeloPAFC, "Modelo a usar para cursos iniciados ao abrigo do DL 55 ou do projeto-piloto da fle" &
        "xibilidade curricular")
        Me.chkNovoModeloPAFC.Visible = False
        '
        'chkAnterior2016
        '
        Me.chkAnterior2016.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAnterior2016.CustomTemplate = "TemporarioCheckBox"
        Me.chkAnterior2016.ForeColor = System.Drawing.Color.Blue
        Me.chkAnterior2016.Location = New System.Drawing.Point(8, 136)
        Me.chkAnterior2016.Name = "chkAnterior2016"
        Me.chkAnterior2016.Size = New System.Drawing.Size(313, 26)
        Me.chkAnterior2016.TabIndex = 5
        Me.chkAnterior2016.Text = "Modelo anterior a 2016"
        Me.ToolTip1.SetToolTip(Me.chkAnterior2016, "Modelo anterior a 2016")
        '
        'chkModeloAPartir2022
        '
        Me.chkModeloAPartir2022.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkModeloAPartir2022.CustomTemplate = "TemporarioCheckBox"
        Me.chkModeloAPartir2022.ForeColor = System.Drawing.Color.Blue
        Me.chkModeloAPartir2022.Location = New System.Drawing.Point(8, 215)
        Me.chkModeloAPartir2022.Name = "chkModeloAPartir2022"
        Me.chkModeloAPartir2022.Size = New System.Drawing.Size(313, 41)
        Me.chkModeloAPartir2022.TabIndex = 5
        Me.chkModeloAPartir2022.Text = "Modelo da Portaria 194/2021, de 17 de setembro" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(para obter QR Code e outro" &
    "s, seguir instruções da DGEEC)"
        Me.ToolTip1.SetToolTip(Me.chkModeloAPartir2022, "Modelo da Portaria 194/2021, de 17 de setembro")
        '
        'rbtDoc
        '
        Me.rbtDoc.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(127, 24)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 1
        Me.rbtDoc.Tag = "1"
        Me.rbtDoc.Text = "Word"
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(23, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtExcel
        '
        Me.rbtExcel.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtExcel.ForeColor = System.Drawing.Color.Blue
        Me.rbtExcel.Location = New System.Drawing.Point(225, 24)
        Me.rbtExcel.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtExcel.Name = "rbtExcel"
        Me.rbtExcel.Size = New System.Drawing.Size(75, 24)
        Me.rbtExcel.TabIndex = 2
        Me.rbtExcel.Tag = "2"
        Me.rbtExcel.Text = "Excel"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtExcel)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(10, 10)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'chkDigitosValidadeCC
        '
        Me.chkDigitosValidadeCC.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDigitosValidadeCC.CustomTemplate = "TemporarioCheckBox"
        Me.chkDigitosValidadeCC.ForeColor = System.Drawing.Color.Blue
        Me.chkDigitosValidadeCC.Location = New System.Drawing.Point(8, 165)
        Me.chkDigitosValidadeCC.Name = "chkDigitosValidadeCC"
        Me.chkDigitosValidadeCC.Size = New System.Drawing.Size(313, 21)
        Me.chkDigitosValidadeCC.TabIndex = 5
        Me.chkDigitosValidadeCC.Text = "Não mostrar os últimos 4 dígitos do CC e data de validade"
        Me.chkDigitosValidadeCC.Visible = False
        '
        'JEscolherDadosP032
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkModeloAPartir2022)
        Me.Controls.Add(Me.chkAnterior2016)
        Me.Controls.Add(Me.chkNovoModeloPAFC)
        Me.Controls.Add(Me.chkDigitosValidadeCC)
        Me.Controls.Add(Me.chkNovoModelo)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkMediaCursoDecLei139)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(343, 296)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkMediaCursoDecLei139 As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtExcel As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents chkNovoModelo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDigitosValidadeCC As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNovoModeloPAFC As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAnterior2016 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkModeloAPartir2022 As Gizmox.WebGUI.Forms.CheckBox
End Class
