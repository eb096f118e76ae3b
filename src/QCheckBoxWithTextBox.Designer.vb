<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QCheckBoxWithTextBox
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FlowLayoutPanel3 = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.cbxValor = New Gizmox.WebGUI.Forms.CheckBox()
        Me.txtExtra = New Gizmox.WebGUI.Forms.TextBox()
        Me.FlowLayoutPanel3.SuspendLayout
        Me.SuspendLayout
        '
        'FlowLayoutPanel3
        '
        Me.FlowLayoutPanel3.Controls.Add(Me.cbxValor)
        Me.FlowLayoutPanel3.Controls.Add(Me.txtExtra)
        Me.FlowLayoutPanel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.FlowLayoutPanel3.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel3.Name = "FlowLayoutPanel3"
        Me.FlowLayoutPanel3.Size = New System.Drawing.Size(461, 24)
        Me.FlowLayoutPanel3.TabIndex = 6
        '
        'cbxValor
        '
        Me.cbxValor.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cbxValor.AutoSize = true
        Me.cbxValor.CustomTemplate = "TemporarioCheckBox"
        Me.cbxValor.Location = New System.Drawing.Point(0, 0)
        Me.cbxValor.Name = "cbxValor"
        Me.cbxValor.Size = New System.Drawing.Size(132, 21)
        Me.cbxValor.TabIndex = 0
        Me.cbxValor.Text = "Conteudo do Controlo"
        '
        'txtExtra
        '
        Me.txtExtra.AllowDrag = false
        Me.txtExtra.Location = New System.Drawing.Point(132, 0)
        Me.txtExtra.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        Me.txtExtra.Name = "txtExtra"
        Me.txtExtra.Size = New System.Drawing.Size(244, 21)
        Me.txtExtra.TabIndex = 0
        '
        'QCheckBoxWithTextBox
        '
        Me.Controls.Add(Me.FlowLayoutPanel3)
        Me.Size = New System.Drawing.Size(461, 23)
        Me.FlowLayoutPanel3.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents FlowLayoutPanel3 As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents txtExtra As Gizmox.WebGUI.Forms.TextBox
    Public WithEvents cbxValor As Gizmox.WebGUI.Forms.CheckBox
End Class
