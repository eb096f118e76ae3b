<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_TiposFaltas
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
        Me.chklsbFaltas = New Gizmox.WebGUI.Forms.CheckedListBox
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.chklsbFaltas)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(5, 5)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(313, 78)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Tipos de faltas"
        '
        'chklsbFaltas
        '
        Me.chklsbFaltas.CheckOnClick = True
        Me.chklsbFaltas.CustomTemplate = "CheckedListBox"
        Me.chklsbFaltas.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.chklsbFaltas.ForeColor = System.Drawing.Color.Blue
        Me.chklsbFaltas.Location = New System.Drawing.Point(3, 17)
        Me.chklsbFaltas.Name = "chklsbFaltas"
        Me.chklsbFaltas.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.One
        Me.chklsbFaltas.Size = New System.Drawing.Size(307, 52)
        Me.chklsbFaltas.TabIndex = 0
        '
        'PreImpressao_TiposFaltas
        '
        Me.Controls.Add(GroupBox1)
        Me.Size = New System.Drawing.Size(328, 90)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chklsbFaltas As Gizmox.WebGUI.Forms.CheckedListBox
End Class
