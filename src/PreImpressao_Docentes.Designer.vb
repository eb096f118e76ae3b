<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_Docentes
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
        cmbDocente = New Gizmox.WebGUI.Forms.ComboBox()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(cmbDocente)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.System
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(5, 5)
        GroupBox1.Name = "GroupBox2"
        GroupBox1.Size = New System.Drawing.Size(313, 60)
        GroupBox1.TabIndex = 3
        GroupBox1.TabStop = False
        GroupBox1.Text = "Docentes"
        '
        'cmbDocente
        '
        cmbDocente.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        cmbDocente.CustomTemplate = "TemporarioComboBox"
        cmbDocente.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        cmbDocente.DropDownWidth = 350
        cmbDocente.ForeColor = System.Drawing.Color.DimGray
        cmbDocente.Location = New System.Drawing.Point(28, 24)
        cmbDocente.Name = "cmbDocente"
        cmbDocente.Size = New System.Drawing.Size(260, 21)
        cmbDocente.TabIndex = 0
        '
        'PreImpressao_Docentes
        '
        Me.Controls.Add(GroupBox1)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmbDocente As Gizmox.WebGUI.Forms.ComboBox

End Class
