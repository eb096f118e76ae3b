<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QFlowCheckBox_Horiz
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
        Me.lblLegenda = New Gizmox.WebGUI.Forms.Label()
        Me.PAContent = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlTop = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLegenda
        '
        Me.lblLegenda.CustomTemplate = "LegendasCEduPergunta"
        Me.lblLegenda.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.lblLegenda.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.lblLegenda.Location = New System.Drawing.Point(0, 0)
        Me.lblLegenda.Name = "lblLegenda"
        Me.lblLegenda.Size = New System.Drawing.Size(800, 18)
        Me.lblLegenda.TabIndex = 0
        Me.lblLegenda.Text = "Label1"
        '
        'PAContent
        '
        Me.PAContent.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.PAContent.DockPadding.Left = 5
        Me.PAContent.Location = New System.Drawing.Point(0, 18)
        Me.PAContent.Name = "PAContent"
        Me.PAContent.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.PAContent.Size = New System.Drawing.Size(800, 375)
        Me.PAContent.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.PAContent)
        Me.Panel1.Controls.Add(Me.pnlTop)
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(800, 393)
        Me.Panel1.TabIndex = 2
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblLegenda)
        Me.pnlTop.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(800, 18)
        Me.pnlTop.TabIndex = 0
        '
        'QFlowCheckBox_Horiz
        '
        Me.Controls.Add(Me.Panel1)
        Me.Size = New System.Drawing.Size(570, 44)
        Me.Panel1.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblLegenda As Gizmox.WebGUI.Forms.Label
    Friend WithEvents PAContent As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlTop As Gizmox.WebGUI.Forms.Panel
End Class
