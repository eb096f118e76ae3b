<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JOpsAta
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.flpCentral = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.pnlFooter = New Gizmox.WebGUI.Forms.Panel()
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.chkLogos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbRodape = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbFolhaSeparada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbParticipantes = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.ckbDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbAnexo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.rbtnSim_NomeReduzido = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao_NomeReduzido = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.flpCentral.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpCentral
        '
        Me.flpCentral.Controls.Add(GroupBox1)
        Me.flpCentral.Controls.Add(Me.gbFormato)
        Me.flpCentral.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.flpCentral.Location = New System.Drawing.Point(0, 0)
        Me.flpCentral.Name = "flpCentral"
        Me.flpCentral.Size = New System.Drawing.Size(331, 376)
        Me.flpCentral.TabIndex = 1
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(8, 75)
        Me.gbFormato.Margin = New Gizmox.WebGUI.Forms.Padding(8, 1, 1, 1)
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
        'pnlFooter
        '
        Me.pnlFooter.Controls.Add(Me.GroupBox2)
        Me.pnlFooter.Controls.Add(Me.chkLogos)
        Me.pnlFooter.Controls.Add(Me.ckbRodape)
        Me.pnlFooter.Controls.Add(Me.ckbFolhaSeparada)
        Me.pnlFooter.Controls.Add(Me.ckbParticipantes)
        Me.pnlFooter.Controls.Add(Me.btnSave)
        Me.pnlFooter.Controls.Add(Me.ckbDataImpressao)
        Me.pnlFooter.Controls.Add(Me.ckbAnexo)
        Me.pnlFooter.Dock = Gizmox.WebGUI.Forms.DockStyle.Right
        Me.pnlFooter.Location = New System.Drawing.Point(0, 134)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(331, 242)
        Me.pnlFooter.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbtnNao)
        Me.GroupBox2.Controls.Add(Me.rbtnSim)
        Me.GroupBox2.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(11, 141)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(310, 60)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Mostrar logótipo de financiamento no rodapé"
        '
        'rbtnNao
        '
        Me.rbtnNao.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnNao.Checked = True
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
        'chkLogos
        '
        Me.chkLogos.AutoSize = True
        Me.chkLogos.Checked = True
        Me.chkLogos.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkLogos.CustomTemplate = "TemporarioCheckBox"
        Me.chkLogos.Location = New System.Drawing.Point(11, 114)
        Me.chkLogos.Name = "chkLogos"
        Me.chkLogos.Size = New System.Drawing.Size(283, 17)
        Me.chkLogos.TabIndex = 5
        Me.chkLogos.Text = "A posição dos logotipos obedece à configuração geral"
        '
        'ckbRodape
        '
        Me.ckbRodape.AutoSize = True
        Me.ckbRodape.Checked = True
        Me.ckbRodape.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbRodape.CustomTemplate = "TemporarioCheckBox"
        Me.ckbRodape.Location = New System.Drawing.Point(11, 94)
        Me.ckbRodape.Name = "ckbRodape"
        Me.ckbRodape.Size = New System.Drawing.Size(84, 17)
        Me.ckbRodape.TabIndex = 5
        Me.ckbRodape.Text = "Com rodapé"
        '
        'ckbFolhaSeparada
        '
        Me.ckbFolhaSeparada.AutoSize = True
        Me.ckbFolhaSeparada.CustomTemplate = "TemporarioCheckBox"
        Me.ckbFolhaSeparada.Location = New System.Drawing.Point(11, 74)
        Me.ckbFolhaSeparada.Name = "ckbFolhaSeparada"
        Me.ckbFolhaSeparada.Size = New System.Drawing.Size(189, 17)
        Me.ckbFolhaSeparada.TabIndex = 5
        Me.ckbFolhaSeparada.Text = "Ata de reunião em folha separada"
        '
        'ckbParticipantes
        '
        Me.ckbParticipantes.AutoSize = True
        Me.ckbParticipantes.Checked = True
        Me.ckbParticipantes.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbParticipantes.CustomTemplate = "TemporarioCheckBox"
        Me.ckbParticipantes.Location = New System.Drawing.Point(11, 54)
        Me.ckbParticipantes.Name = "ckbParticipantes"
        Me.ckbParticipantes.Size = New System.Drawing.Size(157, 17)
        Me.ckbParticipantes.TabIndex = 5
        Me.ckbParticipantes.Text = "Incluir lista de participantes"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(297, 208)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'ckbDataImpressao
        '
        Me.ckbDataImpressao.AutoSize = True
        Me.ckbDataImpressao.Checked = True
        Me.ckbDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbDataImpressao.CustomTemplate = "TemporarioCheckBox"
        Me.ckbDataImpressao.Location = New System.Drawing.Point(11, 33)
        Me.ckbDataImpressao.Name = "ckbDataImpressao"
        Me.ckbDataImpressao.Size = New System.Drawing.Size(180, 17)
        Me.ckbDataImpressao.TabIndex = 5
        Me.ckbDataImpressao.Text = "Incluir data e hora de impressão"
        '
        'ckbAnexo
        '
        Me.ckbAnexo.AutoSize = True
        Me.ckbAnexo.CustomTemplate = "TemporarioCheckBox"
        Me.ckbAnexo.Location = New System.Drawing.Point(11, 11)
        Me.ckbAnexo.Name = "ckbAnexo"
        Me.ckbAnexo.Size = New System.Drawing.Size(155, 17)
        Me.ckbAnexo.TabIndex = 5
        Me.ckbAnexo.Text = "Incluir indicação de anexos"
        '
        'rbtnSim_NomeReduzido
        '
        Me.rbtnSim_NomeReduzido.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim_NomeReduzido.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim_NomeReduzido.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim_NomeReduzido.Location = New System.Drawing.Point(73, 24)
        Me.rbtnSim_NomeReduzido.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim_NomeReduzido.Name = "rbtnSim_NomeReduzido"
        Me.rbtnSim_NomeReduzido.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim_NomeReduzido.TabIndex = 1
        Me.rbtnSim_NomeReduzido.Tag = "1"
        Me.rbtnSim_NomeReduzido.Text = "Sim"
        '
        'rbtnNao_NomeReduzido
        '
        Me.rbtnNao_NomeReduzido.Checked = True
        Me.rbtnNao_NomeReduzido.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao_NomeReduzido.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao_NomeReduzido.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao_NomeReduzido.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao_NomeReduzido.Name = "rbtnNao_NomeReduzido"
        Me.rbtnNao_NomeReduzido.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao_NomeReduzido.TabIndex = 2
        Me.rbtnNao_NomeReduzido.Tag = "2"
        Me.rbtnNao_NomeReduzido.Text = "Não"
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.rbtnSim_NomeReduzido)
        GroupBox1.Controls.Add(Me.rbtnNao_NomeReduzido)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(8, 13)
        GroupBox1.Margin = New Gizmox.WebGUI.Forms.Padding(8, 13, 1, 1)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(313, 60)
        GroupBox1.TabIndex = 0
        GroupBox1.TabStop = False
        GroupBox1.Text = "Nome reduzido dos docentes"
        '
        'JOpsAta
        '
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.flpCentral)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(331, 376)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        Me.flpCentral.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents ckbAnexo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbDataImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents flpCentral As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents pnlFooter As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ckbParticipantes As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbRodape As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbFolhaSeparada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkLogos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim_NomeReduzido As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao_NomeReduzido As Gizmox.WebGUI.Forms.RadioButton
End Class
