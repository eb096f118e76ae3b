<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JEscolhe_Momento_Dominio
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.ckb = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtMomento = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ckbSoMatriculados = New Gizmox.WebGUI.Forms.CheckBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        GroupBox2.Controls.Add(Me.rbtnNao)
        GroupBox2.Controls.Add(Me.rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(9, 162)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Domínios"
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
        Me.rbtnSim.Checked = True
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
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(297, 237)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.DG)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(313, 142)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "{0}"
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.ColumnHeadersVisible = False
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.ckb, Me.dgtMomento})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(12, 26)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(286, 101)
        Me.DG.TabIndex = 0
        '
        'ckb
        '
        Me.ckb.HeaderText = " "
        Me.ckb.Name = "ckb"
        Me.ckb.Width = 30
        '
        'dgtMomento
        '
        Me.dgtMomento.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtMomento.Name = "dgtMomento"
        '
        'ckbSoMatriculados
        '
        Me.ckbSoMatriculados.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.ckbSoMatriculados.CustomTemplate = "TemporarioCheckBox"
        Me.ckbSoMatriculados.Location = New System.Drawing.Point(33, 237)
        Me.ckbSoMatriculados.Name = "ckbSoMatriculados"
        Me.ckbSoMatriculados.Size = New System.Drawing.Size(227, 17)
        Me.ckbSoMatriculados.TabIndex = 4
        Me.ckbSoMatriculados.Text = "Imprimir só alunos matriculados"
        '
        'JEscolhe_Momento_Dominio
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.ckbSoMatriculados)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(GroupBox2)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedSingle
        Me.Size = New System.Drawing.Size(331, 271)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ckbSoMatriculados As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents ckb As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtMomento As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
End Class
