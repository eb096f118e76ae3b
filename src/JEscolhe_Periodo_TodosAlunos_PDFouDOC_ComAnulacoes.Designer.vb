<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_Periodo_TodosAlunos_PDFouDOC_ComAnulacoes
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
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ckbPDAsPreenchidas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ckbComAnulacoes = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.pnlPaginacaoSegura = New Gizmox.WebGUI.Forms.Panel()
        Me.rbtNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtSim = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnNao)
        GroupBox2.Controls.Add(Me.rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(13, 9)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Todos os alunos"
        '
        'rbtnNao
        '
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 3
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 2
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'ckbPDAsPreenchidas
        '
        Me.ckbPDAsPreenchidas.Checked = True
        Me.ckbPDAsPreenchidas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbPDAsPreenchidas.CustomTemplate = "TemporarioCheckBox"
        Me.ckbPDAsPreenchidas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbPDAsPreenchidas.ForeColor = System.Drawing.Color.White
        Me.ckbPDAsPreenchidas.Location = New System.Drawing.Point(180, 287)
        Me.ckbPDAsPreenchidas.Name = "ckbPDAsPreenchidas"
        Me.ckbPDAsPreenchidas.Size = New System.Drawing.Size(128, 24)
        Me.ckbPDAsPreenchidas.TabIndex = 8
        Me.ckbPDAsPreenchidas.Text = "PDAs preenchidas"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(301, 321)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(13, 74)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 4
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 2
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
        Me.rbtDoc.TabIndex = 3
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'ckbComAnulacoes
        '
        Me.ckbComAnulacoes.CustomTemplate = "TemporarioCheckBox"
        Me.ckbComAnulacoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbComAnulacoes.ForeColor = System.Drawing.Color.Blue
        Me.ckbComAnulacoes.Location = New System.Drawing.Point(22, 287)
        Me.ckbComAnulacoes.Name = "ckbComAnulacoes"
        Me.ckbComAnulacoes.Size = New System.Drawing.Size(107, 24)
        Me.ckbComAnulacoes.TabIndex = 8
        Me.ckbComAnulacoes.Text = "Com anulações"
        '
        'pnlPaginacaoSegura
        '
        Me.pnlPaginacaoSegura.Location = New System.Drawing.Point(9, 213)
        Me.pnlPaginacaoSegura.Name = "pnlPaginacaoSegura"
        Me.pnlPaginacaoSegura.Size = New System.Drawing.Size(320, 68)
        Me.pnlPaginacaoSegura.TabIndex = 9
        '
        'rbtNao
        '
        Me.rbtNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtNao.Location = New System.Drawing.Point(191, 28)
        Me.rbtNao.Name = "rbtNao"
        Me.rbtNao.Size = New System.Drawing.Size(53, 17)
        Me.rbtNao.TabIndex = 0
        Me.rbtNao.Text = "Não"
        '
        'rbtSim
        '
        Me.rbtSim.Checked = True
        Me.rbtSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtSim.Location = New System.Drawing.Point(79, 28)
        Me.rbtSim.Name = "rbtSim"
        Me.rbtSim.Size = New System.Drawing.Size(67, 17)
        Me.rbtSim.TabIndex = 0
        Me.rbtSim.Text = "Sim"
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.rbtNao)
        GroupBox1.Controls.Add(Me.rbtSim)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(13, 140)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(313, 60)
        GroupBox1.TabIndex = 3
        GroupBox1.TabStop = False
        GroupBox1.Text = "Com morada"
        '
        'JEscolhe_Periodo_TodosAlunos_PDFouDOC_ComAnulacoes
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(GroupBox1)
        Me.Controls.Add(Me.pnlPaginacaoSegura)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.ckbPDAsPreenchidas)
        Me.Controls.Add(Me.ckbComAnulacoes)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(Me.gbFormato)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(342, 355)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbPDAsPreenchidas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbComAnulacoes As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents pnlPaginacaoSegura As Gizmox.WebGUI.Forms.Panel
    Private WithEvents rbtNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtSim As Gizmox.WebGUI.Forms.RadioButton
End Class
