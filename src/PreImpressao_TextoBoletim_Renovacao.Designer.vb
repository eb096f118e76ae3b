<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_TextoBoletim_Renovacao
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
Me.txtComent = New Gizmox.WebGUI.Forms.TextBox()
Dim GroupBox3 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
GroupBox3.SuspendLayout()
Me.SuspendLayout()
'
'GroupBox3
'
GroupBox3.Controls.Add(Me.txtComent)
GroupBox3.CustomTemplate = "TemporarioTitulo"
GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
GroupBox3.ForeColor = System.Drawing.Color.Blue
GroupBox3.Location = New System.Drawing.Point(5, 5)
GroupBox3.Name = "GroupBox3"
GroupBox3.Size = New System.Drawing.Size(313, 60)
GroupBox3.TabIndex = 4
GroupBox3.TabStop = False
GroupBox3.Text = "Texto a mostrar no topo do boletim"
'
'txtComent
'
Me.txtComent.AllowDrag = False
Me.txtComent.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
Me.txtComent.Location = New System.Drawing.Point(3, 17)
Me.txtComent.MaxLength = 300
Me.txtComent.Multiline = True
Me.txtComent.Name = "txtComent"
Me.txtComent.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
Me.txtComent.Size = New System.Drawing.Size(307, 40)
Me.txtComent.TabIndex = 8
'
'PreImpressao_TextoBoletim_Renovacao
'
Me.Controls.Add(GroupBox3)
Me.Size = New System.Drawing.Size(328, 72)
GroupBox3.ResumeLayout(False)
Me.ResumeLayout(False)

End Sub
    Private WithEvents txtComent As Gizmox.WebGUI.Forms.TextBox

End Class
