<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JConfigTermos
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
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ckbImprimir = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.ckbFrequencia = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbExame1 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbExame2 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbReap1F = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbReap2F = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DGAlunos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtProc = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtImprimir = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbExternos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ckbSemNotas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckMostraData = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbIngresso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ckbReap3F = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbExame3 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbRemoverCIFNegativas = New Gizmox.WebGUI.Forms.CheckBox()
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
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
        GroupBox2.Location = New System.Drawing.Point(9, 542)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(440, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Mostrar assinaturas"
        '
        'rbtnNao
        '
        Me.rbtnNao.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(231, 22)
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
        Me.rbtnSim.Checked = True
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(129, 22)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 2
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(424, 608)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'ckbImprimir
        '
        Me.ckbImprimir.CustomTemplate = "TemporarioCheckBox"
        Me.ckbImprimir.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbImprimir.ForeColor = System.Drawing.Color.Blue
        Me.ckbImprimir.Location = New System.Drawing.Point(388, 226)
        Me.ckbImprimir.Name = "ckbImprimir"
        Me.ckbImprimir.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.Yes
        Me.ckbImprimir.Size = New System.Drawing.Size(17, 18)
        Me.ckbImprimir.TabIndex = 4
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.DarkRed
        Me.Label1.Location = New System.Drawing.Point(13, 519)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Duplo clique no aluno para configurar as disciplinas a imprimir"
        '
        'ckbFrequencia
        '
        Me.ckbFrequencia.AutoSize = True
        Me.ckbFrequencia.Checked = True
        Me.ckbFrequencia.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbFrequencia.CustomTemplate = "TemporarioCheckBox"
        Me.ckbFrequencia.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbFrequencia.ForeColor = System.Drawing.Color.Blue
        Me.ckbFrequencia.Location = New System.Drawing.Point(16, 20)
        Me.ckbFrequencia.Name = "ckbFrequencia"
        Me.ckbFrequencia.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbFrequencia.Size = New System.Drawing.Size(83, 20)
        Me.ckbFrequencia.TabIndex = 4
        Me.ckbFrequencia.Text = "Frequência"
        '
        'ckbExame1
        '
        Me.ckbExame1.AutoSize = True
        Me.ckbExame1.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExame1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbExame1.ForeColor = System.Drawing.Color.Blue
        Me.ckbExame1.Location = New System.Drawing.Point(101, 20)
        Me.ckbExame1.Name = "ckbExame1"
        Me.ckbExame1.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbExame1.Size = New System.Drawing.Size(103, 20)
        Me.ckbExame1.TabIndex = 4
        Me.ckbExame1.Text = "Exames 1ª Fase"
        '
        'ckbExame2
        '
        Me.ckbExame2.AutoSize = True
        Me.ckbExame2.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExame2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbExame2.ForeColor = System.Drawing.Color.Blue
        Me.ckbExame2.Location = New System.Drawing.Point(212, 20)
        Me.ckbExame2.Name = "ckbExame2"
        Me.ckbExame2.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbExame2.Size = New System.Drawing.Size(103, 20)
        Me.ckbExame2.TabIndex = 4
        Me.ckbExame2.Text = "Exames 2ª Fase"
        '
        'ckbReap1F
        '
        Me.ckbReap1F.AutoSize = True
        Me.ckbReap1F.CustomTemplate = "TemporarioCheckBox"
        Me.ckbReap1F.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbReap1F.ForeColor = System.Drawing.Color.Blue
        Me.ckbReap1F.Location = New System.Drawing.Point(101, 48)
        Me.ckbReap1F.Name = "ckbReap1F"
        Me.ckbReap1F.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbReap1F.Size = New System.Drawing.Size(94, 20)
        Me.ckbReap1F.TabIndex = 4
        Me.ckbReap1F.Text = "Reap. 1ª Fase"
        '
        'ckbReap2F
        '
        Me.ckbReap2F.AutoSize = True
        Me.ckbReap2F.CustomTemplate = "TemporarioCheckBox"
        Me.ckbReap2F.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbReap2F.ForeColor = System.Drawing.Color.Blue
        Me.ckbReap2F.Location = New System.Drawing.Point(212, 48)
        Me.ckbReap2F.Name = "ckbReap2F"
        Me.ckbReap2F.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbReap2F.Size = New System.Drawing.Size(94, 20)
        Me.ckbReap2F.TabIndex = 4
        Me.ckbReap2F.Text = "Reap. 2ª Fase"
        '
        'DGAlunos
        '
        Me.DGAlunos.AllowDrag = False
        Me.DGAlunos.AllowDragTargetsPropagation = False
        Me.DGAlunos.AllowUserToAddRows = False
        Me.DGAlunos.AllowUserToDeleteRows = False
        Me.DGAlunos.AllowUserToResizeColumns = False
        Me.DGAlunos.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGAlunos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.DGAlunos.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!)
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGAlunos.ColumnHeadersHeight = 26
        Me.DGAlunos.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGAlunos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtProc, Me.dgtNome, Me.dgtImprimir, Me.DataGridViewTextBoxColumn1})
        Me.DGAlunos.CustomTemplate = "TemporarioNovoStyle"
        Me.DGAlunos.Location = New System.Drawing.Point(13, 221)
        Me.DGAlunos.Name = "DGAlunos"
        Me.DGAlunos.RowHeadersVisible = False
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGAlunos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.Size = New System.Drawing.Size(436, 293)
        Me.DGAlunos.TabIndex = 6
        Me.DGAlunos.UseInternalPaging = False
        '
        'dgtProc
        '
        Me.dgtProc.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle4.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtProc.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgtProc.HeaderText = "Proc"
        Me.dgtProc.Name = "dgtProc"
        Me.dgtProc.ReadOnly = True
        Me.dgtProc.Width = 48
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtNome.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        '
        'dgtImprimir
        '
        Me.dgtImprimir.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle6.NullValue = False
        Me.dgtImprimir.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgtImprimir.HeaderText = " "
        Me.dgtImprimir.Name = "dgtImprimir"
        Me.dgtImprimir.Width = 30
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridViewTextBoxColumn1.HeaderText = " "
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 20
        '
        'ckbExternos
        '
        Me.ckbExternos.AutoSize = True
        Me.ckbExternos.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExternos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbExternos.ForeColor = System.Drawing.Color.Blue
        Me.ckbExternos.Location = New System.Drawing.Point(25, 116)
        Me.ckbExternos.Name = "ckbExternos"
        Me.ckbExternos.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbExternos.Size = New System.Drawing.Size(243, 20)
        Me.ckbExternos.TabIndex = 4
        Me.ckbExternos.Text = "Incluir exames externos (da fase escolhida)"
        '
        'ckbSemNotas
        '
        Me.ckbSemNotas.AutoSize = True
        Me.ckbSemNotas.CustomTemplate = "TemporarioCheckBox"
        Me.ckbSemNotas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbSemNotas.ForeColor = System.Drawing.Color.Blue
        Me.ckbSemNotas.Location = New System.Drawing.Point(25, 191)
        Me.ckbSemNotas.Name = "ckbSemNotas"
        Me.ckbSemNotas.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbSemNotas.Size = New System.Drawing.Size(77, 20)
        Me.ckbSemNotas.TabIndex = 4
        Me.ckbSemNotas.Text = "Sem notas"
        '
        'ckMostraData
        '
        Me.ckMostraData.AutoSize = True
        Me.ckMostraData.CustomTemplate = "TemporarioCheckBox"
        Me.ckMostraData.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckMostraData.ForeColor = System.Drawing.Color.Blue
        Me.ckMostraData.Location = New System.Drawing.Point(25, 166)
        Me.ckMostraData.Name = "ckMostraData"
        Me.ckMostraData.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckMostraData.Size = New System.Drawing.Size(161, 20)
        Me.ckMostraData.TabIndex = 4
        Me.ckMostraData.Text = "Mostrar data de impressão"
        '
        'ckbIngresso
        '
        Me.ckbIngresso.AutoSize = True
        Me.ckbIngresso.CustomTemplate = "TemporarioCheckBox"
        Me.ckbIngresso.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbIngresso.ForeColor = System.Drawing.Color.Blue
        Me.ckbIngresso.Location = New System.Drawing.Point(25, 141)
        Me.ckbIngresso.Name = "ckbIngresso"
        Me.ckbIngresso.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbIngresso.Size = New System.Drawing.Size(266, 20)
        Me.ckbIngresso.TabIndex = 4
        Me.ckbIngresso.Text = "Incluir exames para ingresso (da fase escolhida)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ckbReap3F)
        Me.GroupBox1.Controls.Add(Me.ckbExame3)
        Me.GroupBox1.Controls.Add(Me.ckbFrequencia)
        Me.GroupBox1.Controls.Add(Me.ckbExame1)
        Me.GroupBox1.Controls.Add(Me.ckbExame2)
        Me.GroupBox1.Controls.Add(Me.ckbReap1F)
        Me.GroupBox1.Controls.Add(Me.ckbReap2F)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(440, 79)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selecionar tipo de termos"
        '
        'ckbReap3F
        '
        Me.ckbReap3F.AutoSize = True
        Me.ckbReap3F.CustomTemplate = "TemporarioCheckBox"
        Me.ckbReap3F.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbReap3F.ForeColor = System.Drawing.Color.Blue
        Me.ckbReap3F.Location = New System.Drawing.Point(320, 48)
        Me.ckbReap3F.Name = "ckbReap3F"
        Me.ckbReap3F.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbReap3F.Size = New System.Drawing.Size(94, 20)
        Me.ckbReap3F.TabIndex = 4
        Me.ckbReap3F.Text = "Reap. 3ª Fase"
        '
        'ckbExame3
        '
        Me.ckbExame3.AutoSize = True
        Me.ckbExame3.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExame3.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbExame3.ForeColor = System.Drawing.Color.Blue
        Me.ckbExame3.Location = New System.Drawing.Point(320, 20)
        Me.ckbExame3.Name = "ckbExame3"
        Me.ckbExame3.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbExame3.Size = New System.Drawing.Size(103, 20)
        Me.ckbExame3.TabIndex = 4
        Me.ckbExame3.Text = "Exames 3ª Fase"
        '
        'ckbRemoverCIFNegativas
        '
        Me.ckbRemoverCIFNegativas.AutoSize = True
        Me.ckbRemoverCIFNegativas.CustomTemplate = "TemporarioCheckBox"
        Me.ckbRemoverCIFNegativas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbRemoverCIFNegativas.ForeColor = System.Drawing.Color.Blue
        Me.ckbRemoverCIFNegativas.Location = New System.Drawing.Point(25, 90)
        Me.ckbRemoverCIFNegativas.Name = "ckbRemoverCIFNegativas"
        Me.ckbRemoverCIFNegativas.RightToLeft = Gizmox.WebGUI.Forms.RightToLeft.No
        Me.ckbRemoverCIFNegativas.Size = New System.Drawing.Size(205, 20)
        Me.ckbRemoverCIFNegativas.TabIndex = 4
        Me.ckbRemoverCIFNegativas.Text = "Excluir disciplinas com CIF negativa"
        '
        'JConfigTermos
        '
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.ckbRemoverCIFNegativas)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(Me.ckbImprimir)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ckbIngresso)
        Me.Controls.Add(Me.ckMostraData)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.ckbSemNotas)
        Me.Controls.Add(Me.ckbExternos)
        Me.Controls.Add(Me.DGAlunos)
        Me.Controls.Add(Me.Label1)
        Me.CustomTemplate = "PopUpMove "
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(467, 642)
        Me.Text = "CONFIGURAR OPÇÕES DE IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents ckbImprimir As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents ckbFrequencia As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbExame1 As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbExame2 As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbReap1F As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbReap2F As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DGAlunos As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtProc As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtImprimir As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents ckbExternos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents ckbSemNotas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckMostraData As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbIngresso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbRemoverCIFNegativas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbReap3F As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbExame3 As Gizmox.WebGUI.Forms.CheckBox
End Class
