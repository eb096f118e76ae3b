<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_IncluirExamesExternos
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'The Web Form Designer requires the following procedure
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ckbExame = New Gizmox.WebGUI.Forms.CheckBox()
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox4 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.ckbExame)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(5, 5)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(313, 60)
        GroupBox4.TabIndex = 4
        GroupBox4.TabStop = False
        GroupBox4.Text = "Exames externos"
        '
        'ckbExame
        '
        Me.ckbExame.CustomTemplate = "TemporarioCheckBox"
        Me.ckbExame.Location = New System.Drawing.Point(8, 17)
        Me.ckbExame.Name = "ckbExame"
        Me.ckbExame.Size = New System.Drawing.Size(297, 35)
        Me.ckbExame.TabIndex = 0
        Me.ckbExame.Text = "Incluir disciplinas realizadas somente por exame (sem frequência)"
        '
        'PreImpressao_IncluirExamesExternos
        '
        Me.Controls.Add(GroupBox4)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ckbExame As Gizmox.WebGUI.Forms.CheckBox

End Class
