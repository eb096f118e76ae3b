<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ElementosReuniao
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
        Me.cbxPresidenteSecretario = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cbxPresidente = New Gizmox.WebGUI.Forms.CheckBox()
        Dim GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.cbxPresidenteSecretario)
        GroupBox2.Controls.Add(Me.cbxPresidente)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 85)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Elementos"
        '
        'cbxPresidenteSecretario
        '
        Me.cbxPresidenteSecretario.CustomTemplate = "TemporarioCheckBox"
        Me.cbxPresidenteSecretario.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxPresidenteSecretario.ForeColor = System.Drawing.Color.Blue
        Me.cbxPresidenteSecretario.Location = New System.Drawing.Point(17, 50)
        Me.cbxPresidenteSecretario.Name = "cbxPresidenteSecretario"
        Me.cbxPresidenteSecretario.Size = New System.Drawing.Size(264, 17)
        Me.cbxPresidenteSecretario.TabIndex = 1
        Me.cbxPresidenteSecretario.Text = "com presidente e secretário"
        '
        'cbxPresidente
        '
        Me.cbxPresidente.CustomTemplate = "TemporarioCheckBox"
        Me.cbxPresidente.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxPresidente.ForeColor = System.Drawing.Color.Blue
        Me.cbxPresidente.Location = New System.Drawing.Point(17, 29)
        Me.cbxPresidente.Name = "cbxPresidente"
        Me.cbxPresidente.Size = New System.Drawing.Size(264, 17)
        Me.cbxPresidente.TabIndex = 0
        Me.cbxPresidente.Text = "com presidente"
        '
        'PreImpressao_ElementosReuniao
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 99)
        Me.Text = "PreImpressao_MesAno"
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cbxPresidenteSecretario As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cbxPresidente As Gizmox.WebGUI.Forms.CheckBox
End Class
