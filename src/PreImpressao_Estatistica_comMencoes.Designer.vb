<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_Estatistica_comMencoes
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.grp_mencoes = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rdb_naoMencoes = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rdb_simMencoes = New Gizmox.WebGUI.Forms.RadioButton()
        Me.Agr = New Gizmox.WebGUI.Forms.Label()
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.grp_mencoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnNao)
        GroupBox2.Controls.Add(Me.rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Estatística"
        '
        'rbtnNao
        '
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
        'grp_mencoes
        '
        Me.grp_mencoes.Controls.Add(Me.rdb_naoMencoes)
        Me.grp_mencoes.Controls.Add(Me.rdb_simMencoes)
        Me.grp_mencoes.Controls.Add(Me.Agr)
        Me.grp_mencoes.CustomTemplate = "TemporarioTitulo"
        Me.grp_mencoes.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
        Me.grp_mencoes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grp_mencoes.ForeColor = System.Drawing.Color.Blue
        Me.grp_mencoes.Location = New System.Drawing.Point(5, 65)
        Me.grp_mencoes.Name = "grp_mencoes"
        Me.grp_mencoes.Size = New System.Drawing.Size(313, 81)
        Me.grp_mencoes.TabIndex = 3
        Me.grp_mencoes.TabStop = False
        Me.grp_mencoes.Text = "Agregar menções oficiais com níveis *"
        Me.grp_mencoes.Visible = False
        '
        'rdb_naoMencoes
        '
        Me.rdb_naoMencoes.Checked = True
        Me.rdb_naoMencoes.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rdb_naoMencoes.ForeColor = System.Drawing.Color.Blue
        Me.rdb_naoMencoes.Location = New System.Drawing.Point(176, 24)
        Me.rdb_naoMencoes.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rdb_naoMencoes.Name = "rdb_naoMencoes"
        Me.rdb_naoMencoes.Size = New System.Drawing.Size(75, 24)
        Me.rdb_naoMencoes.TabIndex = 3
        Me.rdb_naoMencoes.Tag = "2"
        Me.rdb_naoMencoes.Text = "Não"
        '
        'rdb_simMencoes
        '
        Me.rdb_simMencoes.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rdb_simMencoes.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rdb_simMencoes.ForeColor = System.Drawing.Color.Blue
        Me.rdb_simMencoes.Location = New System.Drawing.Point(73, 24)
        Me.rdb_simMencoes.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rdb_simMencoes.Name = "rdb_simMencoes"
        Me.rdb_simMencoes.Size = New System.Drawing.Size(75, 24)
        Me.rdb_simMencoes.TabIndex = 2
        Me.rdb_simMencoes.Tag = "1"
        Me.rdb_simMencoes.Text = "Sim"
        '
        'Agr
        '
        Me.Agr.CustomTemplate = "TemporarioLegendas"
        Me.Agr.Location = New System.Drawing.Point(3, 60)
        Me.Agr.Name = "Agr"
        Me.Agr.Size = New System.Drawing.Size(170, 14)
        Me.Agr.TabIndex = 4
        Me.Agr.Text = "* Agregação: 2/I, 3/S, 4/B, 5/MB"
        Me.Agr.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PreImpressao_Estatistica_comMencoes
        '
        Me.Controls.Add(Me.grp_mencoes)
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 151)
        GroupBox2.ResumeLayout(False)
        Me.grp_mencoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rdb_naoMencoes As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rdb_simMencoes As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents Agr As Gizmox.WebGUI.Forms.Label
    Public WithEvents grp_mencoes As Gizmox.WebGUI.Forms.GroupBox

End Class
