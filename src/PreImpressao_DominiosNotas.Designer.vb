<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DominiosNotas
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Gizmox Designer
    'It can be modified using the Gizmox Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        rbtnNao = New Gizmox.WebGUI.Forms.RadioButton
        rbtnSim = New Gizmox.WebGUI.Forms.RadioButton
        gbComNotas = New Gizmox.WebGUI.Forms.GroupBox
        rbtnOcultaNota = New Gizmox.WebGUI.Forms.RadioButton
        rbtnMostraNota = New Gizmox.WebGUI.Forms.RadioButton
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox2.SuspendLayout()
        Me.gbComNotas.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(rbtnNao)
        GroupBox2.Controls.Add(rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.System
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(186, 60)
        GroupBox2.TabIndex = 0
        GroupBox2.TabStop = False
        GroupBox2.Text = "Domínios"
        '
        'rbtnNao
        '
        Me.rbtnNao.Checked = True
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(118, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(53, 24)
        Me.rbtnNao.TabIndex = 1
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(31, 24)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(52, 24)
        Me.rbtnSim.TabIndex = 0
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'gbComNotas
        '
        Me.gbComNotas.Controls.Add(rbtnOcultaNota)
        Me.gbComNotas.Controls.Add(rbtnMostraNota)
        Me.gbComNotas.CustomTemplate = "TemporarioTitulo"
        Me.gbComNotas.Enabled = False
        Me.gbComNotas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.System
        Me.gbComNotas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbComNotas.ForeColor = System.Drawing.Color.Blue
        Me.gbComNotas.Location = New System.Drawing.Point(191, 5)
        Me.gbComNotas.Name = "gbComNotas"
        Me.gbComNotas.Size = New System.Drawing.Size(128, 60)
        Me.gbComNotas.TabIndex = 1
        Me.gbComNotas.TabStop = False
        Me.gbComNotas.Text = "Mostra notas"
        '
        'rbtnOcultaNota
        '
        Me.rbtnOcultaNota.Checked = True
        Me.rbtnOcultaNota.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnOcultaNota.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnOcultaNota.ForeColor = System.Drawing.Color.Blue
        Me.rbtnOcultaNota.Location = New System.Drawing.Point(69, 24)
        Me.rbtnOcultaNota.Name = "rbtnOcultaNota"
        Me.rbtnOcultaNota.Size = New System.Drawing.Size(52, 24)
        Me.rbtnOcultaNota.TabIndex = 1
        Me.rbtnOcultaNota.Text = "Não"
        '
        'rbtnMostraNota
        '
        Me.rbtnMostraNota.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnMostraNota.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnMostraNota.ForeColor = System.Drawing.Color.Blue
        Me.rbtnMostraNota.Location = New System.Drawing.Point(14, 24)
        Me.rbtnMostraNota.Name = "rbtnMostraNota"
        Me.rbtnMostraNota.Size = New System.Drawing.Size(50, 24)
        Me.rbtnMostraNota.TabIndex = 0
        Me.rbtnMostraNota.Text = "Sim"
        '
        'PreImpressao_DominiosNotas
        '
        Me.Controls.Add(gbComNotas)
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox2.ResumeLayout(False)
        Me.gbComNotas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnOcultaNota As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnMostraNota As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbComNotas As Gizmox.WebGUI.Forms.GroupBox

End Class
