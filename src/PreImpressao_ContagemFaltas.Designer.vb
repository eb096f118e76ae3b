<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ContagemFaltas
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtnFaltasCurso = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtnFaltasConfig = New Gizmox.WebGUI.Forms.RadioButton
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnFaltasCurso)
        GroupBox2.Controls.Add(Me.rbtnFaltasConfig)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Contagem faltas"
        '
        'rbtnFaltasCurso
        '
        Me.rbtnFaltasCurso.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnFaltasCurso.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnFaltasCurso.ForeColor = System.Drawing.Color.Blue
        Me.rbtnFaltasCurso.Location = New System.Drawing.Point(226, 24)
        Me.rbtnFaltasCurso.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnFaltasCurso.Name = "rbtnFaltasCurso"
        Me.rbtnFaltasCurso.Size = New System.Drawing.Size(80, 24)
        Me.rbtnFaltasCurso.TabIndex = 3
        Me.rbtnFaltasCurso.Tag = "2"
        Me.rbtnFaltasCurso.Text = "Por curso"
        '
        'rbtnFaltasConfig
        '
        Me.rbtnFaltasConfig.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnFaltasConfig.Checked = True
        Me.rbtnFaltasConfig.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnFaltasConfig.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnFaltasConfig.ForeColor = System.Drawing.Color.Blue
        Me.rbtnFaltasConfig.Location = New System.Drawing.Point(8, 24)
        Me.rbtnFaltasConfig.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnFaltasConfig.Name = "rbtnFaltasConfig"
        Me.rbtnFaltasConfig.Size = New System.Drawing.Size(208, 24)
        Me.rbtnFaltasConfig.TabIndex = 2
        Me.rbtnFaltasConfig.Tag = "1"
        Me.rbtnFaltasConfig.Text = "Conforme as configurações gerais"
        '
        'PreImpressao_ContagemFaltas
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.Text = "PreImpressao_ContagemFaltas"
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnFaltasCurso As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnFaltasConfig As Gizmox.WebGUI.Forms.RadioButton

End Class
