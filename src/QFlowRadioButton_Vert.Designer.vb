<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QFlowRadioButton_Vert
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLegenda = New Gizmox.WebGUI.Forms.Label()
        Me.PAContent = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.pnlTop = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLegenda
        '
        Me.lblLegenda.AutoSize = True
        Me.lblLegenda.CustomTemplate = "LegendasCEduPergunta"
        Me.lblLegenda.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.lblLegenda.Location = New System.Drawing.Point(0, 0)
        Me.lblLegenda.MinimumSize = New System.Drawing.Size(0, 16)
        Me.lblLegenda.Name = "lblLegenda"
        Me.lblLegenda.Size = New System.Drawing.Size(40, 16)
        Me.lblLegenda.TabIndex = 0
        Me.lblLegenda.Text = "Label1"
        Me.lblLegenda.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'PAContent
        '
        Me.PAContent.AutoScroll = True
        Me.PAContent.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.PAContent.Location = New System.Drawing.Point(0, 0)
        Me.PAContent.Name = "PAContent"
        Me.PAContent.Size = New System.Drawing.Size(570, 26)
        Me.PAContent.TabIndex = 0
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblLegenda)
        Me.pnlTop.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(570, 20)
        Me.pnlTop.TabIndex = 1
        '
        'QFlowRadioButton_Vert
        '
        Me.Controls.Add(Me.PAContent)
        Me.Controls.Add(Me.pnlTop)
        Me.Size = New System.Drawing.Size(570, 44)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLegenda As Gizmox.WebGUI.Forms.Label
    Friend WithEvents PAContent As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents pnlTop As Gizmox.WebGUI.Forms.Panel

End Class
