<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_SeparaActaReuniao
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
        Dim GroupBox3 As Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.rbtSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnRodapeNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnRodapeSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbDisciplinas = New Gizmox.WebGUI.Forms.GroupBox()
        Me.cbxAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DGDisciplinas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtCheck = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.flpCentral = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.pnlFooter = New Gizmox.WebGUI.Forms.Panel()
        Me.chkLogos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.ckbDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbAnexo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.rbtnSim_NomeReduzido = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao_NomeReduzido = New Gizmox.WebGUI.Forms.RadioButton()
        GroupBox3 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox3.SuspendLayout()
        GroupBox2.SuspendLayout()
        Me.gbDisciplinas.SuspendLayout()
        CType(Me.DGDisciplinas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.flpCentral.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(Me.rbtSim)
        GroupBox3.Controls.Add(Me.rbtNao)
        GroupBox3.CustomTemplate = "TemporarioTitulo"
        GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox3.ForeColor = System.Drawing.Color.Blue
        GroupBox3.Location = New System.Drawing.Point(8, 87)
        GroupBox3.Margin = New Gizmox.WebGUI.Forms.Padding(8, 13, 1, 1)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New System.Drawing.Size(313, 60)
        GroupBox3.TabIndex = 0
        GroupBox3.TabStop = False
        GroupBox3.Text = "Ata da reunião em folha separada"
        '
        'rbtSim
        '
        Me.rbtSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtSim.Name = "rbtSim"
        Me.rbtSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtSim.TabIndex = 1
        Me.rbtSim.Tag = "1"
        Me.rbtSim.Text = "Sim"
        '
        'rbtNao
        '
        Me.rbtNao.Checked = True
        Me.rbtNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtNao.Name = "rbtNao"
        Me.rbtNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtNao.TabIndex = 2
        Me.rbtNao.Tag = "2"
        Me.rbtNao.Text = "Não"
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnRodapeNao)
        GroupBox2.Controls.Add(Me.rbtnRodapeSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(8, 149)
        GroupBox2.Margin = New Gizmox.WebGUI.Forms.Padding(8, 1, 1, 1)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Com rodapé"
        '
        'rbtnRodapeNao
        '
        Me.rbtnRodapeNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnRodapeNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnRodapeNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnRodapeNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnRodapeNao.Name = "rbtnRodapeNao"
        Me.rbtnRodapeNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnRodapeNao.TabIndex = 3
        Me.rbtnRodapeNao.Tag = "2"
        Me.rbtnRodapeNao.Text = "Não"
        '
        'rbtnRodapeSim
        '
        Me.rbtnRodapeSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnRodapeSim.Checked = True
        Me.rbtnRodapeSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnRodapeSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnRodapeSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtnRodapeSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnRodapeSim.Name = "rbtnRodapeSim"
        Me.rbtnRodapeSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnRodapeSim.TabIndex = 2
        Me.rbtnRodapeSim.Tag = "1"
        Me.rbtnRodapeSim.Text = "Sim"
        '
        'gbDisciplinas
        '
        Me.gbDisciplinas.Controls.Add(Me.cbxAll)
        Me.gbDisciplinas.Controls.Add(Me.DGDisciplinas)
        Me.gbDisciplinas.CustomTemplate = "TemporarioTitulo"
        Me.gbDisciplinas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbDisciplinas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.gbDisciplinas.Location = New System.Drawing.Point(8, 273)
        Me.gbDisciplinas.Margin = New Gizmox.WebGUI.Forms.Padding(8, 1, 1, 1)
        Me.gbDisciplinas.Name = "gbDisciplinas"
        Me.gbDisciplinas.Size = New System.Drawing.Size(313, 172)
        Me.gbDisciplinas.TabIndex = 2
        Me.gbDisciplinas.TabStop = False
        Me.gbDisciplinas.Text = "Disciplinas para impressão"
        '
        'cbxAll
        '
        Me.cbxAll.AutoSize = True
        Me.cbxAll.Location = New System.Drawing.Point(23, 31)
        Me.cbxAll.Name = "cbxAll"
        Me.cbxAll.Size = New System.Drawing.Size(15, 14)
        Me.cbxAll.TabIndex = 2
        '
        'DGDisciplinas
        '
        Me.DGDisciplinas.AllowDrag = False
        Me.DGDisciplinas.AllowDragTargetsPropagation = False
        Me.DGDisciplinas.AllowUserToAddRows = False
        Me.DGDisciplinas.AllowUserToDeleteRows = False
        Me.DGDisciplinas.AllowUserToResizeColumns = False
        Me.DGDisciplinas.AllowUserToResizeRows = False
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplinas.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGDisciplinas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGDisciplinas.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle1.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGDisciplinas.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGDisciplinas.ColumnHeadersHeight = 26
        Me.DGDisciplinas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGDisciplinas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtCheck, Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2})
        Me.DGDisciplinas.CustomTemplate = "TemporarioNovoStyle"
        Me.DGDisciplinas.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.DGDisciplinas.Location = New System.Drawing.Point(3, 17)
        Me.DGDisciplinas.Margin = New Gizmox.WebGUI.Forms.Padding(10)
        Me.DGDisciplinas.Name = "DGDisciplinas"
        Me.DGDisciplinas.RowHeadersVisible = False
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplinas.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DGDisciplinas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplinas.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGDisciplinas.Size = New System.Drawing.Size(307, 152)
        Me.DGDisciplinas.TabIndex = 1
        Me.DGDisciplinas.UseInternalPaging = False
        '
        'dgtCheck
        '
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.NullValue = False
        Me.dgtCheck.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgtCheck.HeaderText = " "
        Me.dgtCheck.Name = "dgtCheck"
        Me.dgtCheck.Width = 25
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridViewTextBoxColumn1.HeaderText = "Disciplina"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 245
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridViewTextBoxColumn2.HeaderText = " "
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 18
        '
        'flpCentral
        '
        Me.flpCentral.Controls.Add(GroupBox1)
        Me.flpCentral.Controls.Add(GroupBox3)
        Me.flpCentral.Controls.Add(GroupBox2)
        Me.flpCentral.Controls.Add(Me.gbFormato)
        Me.flpCentral.Controls.Add(Me.gbDisciplinas)
        Me.flpCentral.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.flpCentral.Location = New System.Drawing.Point(0, 0)
        Me.flpCentral.Name = "flpCentral"
        Me.flpCentral.Size = New System.Drawing.Size(331, 565)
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
        Me.gbFormato.Location = New System.Drawing.Point(8, 211)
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
        Me.pnlFooter.Controls.Add(Me.chkLogos)
        Me.pnlFooter.Controls.Add(Me.btnSave)
        Me.pnlFooter.Controls.Add(Me.ckbDataImpressao)
        Me.pnlFooter.Controls.Add(Me.ckbAnexo)
        Me.pnlFooter.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 447)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(331, 118)
        Me.pnlFooter.TabIndex = 0
        '
        'chkLogos
        '
        Me.chkLogos.AutoSize = True
        Me.chkLogos.Checked = True
        Me.chkLogos.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkLogos.CustomTemplate = "TemporarioCheckBox"
        Me.chkLogos.Location = New System.Drawing.Point(11, 59)
        Me.chkLogos.Name = "chkLogos"
        Me.chkLogos.Size = New System.Drawing.Size(283, 17)
        Me.chkLogos.TabIndex = 5
        Me.chkLogos.Text = "A posição dos logotipos obedece à configuração geral"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(297, 84)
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
        'JEscolhe_SeparaActaReuniao
        '
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.flpCentral)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(331, 565)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox3.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        Me.gbDisciplinas.ResumeLayout(False)
        CType(Me.DGDisciplinas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.flpCentral.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnRodapeNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnRodapeSim As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents cbxAll As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DGDisciplinas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtCheck As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbAnexo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbDataImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents flpCentral As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents pnlFooter As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents gbDisciplinas As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents chkLogos As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents rbtnSim_NomeReduzido As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao_NomeReduzido As Gizmox.WebGUI.Forms.RadioButton
End Class
