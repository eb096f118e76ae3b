<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_AgrupaPorEscola
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI UserControl Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI control Designer
    'It can be modified using the WebGUI control Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbxAgrupa = New Gizmox.WebGUI.Forms.CheckBox
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.cbxAgrupa)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Escola"
        '
        'cbxAgrupa
        '
        Me.cbxAgrupa.AutoSize = True
        Me.cbxAgrupa.CustomTemplate = "TemporarioCheckBox"
        Me.cbxAgrupa.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cbxAgrupa.Location = New System.Drawing.Point(17, 29)
        Me.cbxAgrupa.Name = "cbxAgrupa"
        Me.cbxAgrupa.Size = New System.Drawing.Size(121, 20)
        Me.cbxAgrupa.TabIndex = 0
        Me.cbxAgrupa.Text = "Agrupar por escola"
        '
        'PreImpressao_AgrupaPorEscola
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.Text = "PreImpressao_MesAno"
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cbxAgrupa As Gizmox.WebGUI.Forms.CheckBox
End Class
