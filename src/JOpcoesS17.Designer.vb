<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JOpcoesS17
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.ckbModeloAPartir2022 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbTitulo = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.gbTitulo.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(303, 218)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "I"
        '
        'ckbModeloAPartir2022
        '
        Me.ckbModeloAPartir2022.AutoSize = True
        Me.ckbModeloAPartir2022.CustomTemplate = "TemporarioCheckBox"
        Me.ckbModeloAPartir2022.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbModeloAPartir2022.ForeColor = System.Drawing.Color.Blue
        Me.ckbModeloAPartir2022.Location = New System.Drawing.Point(9, 169)
        Me.ckbModeloAPartir2022.Name = "ckbModeloAPartir2022"
        Me.ckbModeloAPartir2022.Size = New System.Drawing.Size(324, 36)
        Me.ckbModeloAPartir2022.TabIndex = 0
        Me.ckbModeloAPartir2022.Text = "Modelo da Portaria 194/2021, de 17 de setembro" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(para obter QR Code e ou" & _
    "tros, seguir instruções da DGEEC)"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(313, 33)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Incluir registo de participação em representação dos pares em órgãos ou em ativid" & _
    "ades/projetos"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(73, 44)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 5
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'rbtnNao
        '
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 44)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 6
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'gbTitulo
        '
        Me.gbTitulo.Controls.Add(Me.Label1)
        Me.gbTitulo.Controls.Add(Me.rbtnSim)
        Me.gbTitulo.Controls.Add(Me.rbtnNao)
        Me.gbTitulo.CustomTemplate = "TemporarioTitulo"
        Me.gbTitulo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTitulo.ForeColor = System.Drawing.Color.Blue
        Me.gbTitulo.Location = New System.Drawing.Point(9, 81)
        Me.gbTitulo.Name = "gbTitulo"
        Me.gbTitulo.Size = New System.Drawing.Size(319, 75)
        Me.gbTitulo.TabIndex = 4
        Me.gbTitulo.TabStop = False
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtDoc
        '
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(176, 24)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 1
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(9, 9)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(316, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'JOpcoesS17
        '
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.gbTitulo)
        Me.Controls.Add(Me.ckbModeloAPartir2022)
        Me.Controls.Add(Me.btnSave)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(337, 252)
        Me.Text = "Opções impressão"
        Me.gbTitulo.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ckbModeloAPartir2022 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents gbTitulo As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
End Class
