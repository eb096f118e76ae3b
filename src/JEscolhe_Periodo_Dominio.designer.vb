<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_Periodo_Dominio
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtTodosPeriodos = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt1Periodo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt2Periodo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt3Periodo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ckbSoMatriculados = New Gizmox.WebGUI.Forms.CheckBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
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
        GroupBox2.Location = New System.Drawing.Point(9, 110)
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
        Me.btnSave.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(297, 180)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtTodosPeriodos)
        Me.GroupBox1.Controls.Add(Me.rbt1Periodo)
        Me.GroupBox1.Controls.Add(Me.rbt2Periodo)
        Me.GroupBox1.Controls.Add(Me.rbt3Periodo)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(313, 95)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "{0}"
        '
        'rbtTodosPeriodos
        '
        Me.rbtTodosPeriodos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtTodosPeriodos.Checked = True
        Me.rbtTodosPeriodos.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtTodosPeriodos.ForeColor = System.Drawing.Color.Blue
        Me.rbtTodosPeriodos.Location = New System.Drawing.Point(119, 57)
        Me.rbtTodosPeriodos.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtTodosPeriodos.Name = "rbtTodosPeriodos"
        Me.rbtTodosPeriodos.Size = New System.Drawing.Size(75, 24)
        Me.rbtTodosPeriodos.TabIndex = 2
        Me.rbtTodosPeriodos.Tag = "1"
        Me.rbtTodosPeriodos.Text = "Todos"
        '
        'rbt1Periodo
        '
        Me.rbt1Periodo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbt1Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt1Periodo.ForeColor = System.Drawing.Color.Blue
        Me.rbt1Periodo.Location = New System.Drawing.Point(24, 23)
        Me.rbt1Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbt1Periodo.Name = "rbt1Periodo"
        Me.rbt1Periodo.Size = New System.Drawing.Size(75, 24)
        Me.rbt1Periodo.TabIndex = 2
        Me.rbt1Periodo.Tag = "1"
        Me.rbt1Periodo.Text = "1º {0}"
        '
        'rbt2Periodo
        '
        Me.rbt2Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt2Periodo.ForeColor = System.Drawing.Color.Blue
        Me.rbt2Periodo.Location = New System.Drawing.Point(119, 23)
        Me.rbt2Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbt2Periodo.Name = "rbt2Periodo"
        Me.rbt2Periodo.Size = New System.Drawing.Size(75, 24)
        Me.rbt2Periodo.TabIndex = 3
        Me.rbt2Periodo.Tag = "2"
        Me.rbt2Periodo.Text = "2º {0}"
        '
        'rbt3Periodo
        '
        Me.rbt3Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt3Periodo.ForeColor = System.Drawing.Color.Blue
        Me.rbt3Periodo.Location = New System.Drawing.Point(216, 23)
        Me.rbt3Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbt3Periodo.Name = "rbt3Periodo"
        Me.rbt3Periodo.Size = New System.Drawing.Size(75, 24)
        Me.rbt3Periodo.TabIndex = 4
        Me.rbt3Periodo.Tag = "3"
        Me.rbt3Periodo.Text = "3º {0}"
        '
        'ckbSoMatriculados
        '
        Me.ckbSoMatriculados.CustomTemplate = "TemporarioCheckBox"
        Me.ckbSoMatriculados.Location = New System.Drawing.Point(33, 185)
        Me.ckbSoMatriculados.Name = "ckbSoMatriculados"
        Me.ckbSoMatriculados.Size = New System.Drawing.Size(227, 17)
        Me.ckbSoMatriculados.TabIndex = 4
        Me.ckbSoMatriculados.Text = "Imprimir só alunos matriculados"
        '
        'JEscolhe_Periodo_Dominio
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.ckbSoMatriculados)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(GroupBox2)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedSingle
        Me.Size = New System.Drawing.Size(331, 214)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt1Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt2Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt3Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtTodosPeriodos As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ckbSoMatriculados As Gizmox.WebGUI.Forms.CheckBox
End Class
