<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhePreImpressaoOpcoes
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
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
        Me.pnlButtom = New Gizmox.WebGUI.Forms.Panel
        Me.btnSave = New Gizmox.WebGUI.Forms.Button
        Me.pnlContent = New Gizmox.WebGUI.Forms.FlowLayoutPanel
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.pnlButtom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlButtom
        '
        Me.pnlButtom.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.SystemColors.Control)
        Me.pnlButtom.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Single
        Me.pnlButtom.Controls.Add(Me.btnSave)
        Me.pnlButtom.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlButtom.Location = New System.Drawing.Point(0, 21)
        Me.pnlButtom.Name = "pnlButtom"
        Me.pnlButtom.Size = New System.Drawing.Size(350, 35)
        Me.pnlButtom.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(307, 0)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlContent.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(350, 21)
        Me.pnlContent.TabIndex = 0
        '
        'JEscolhePreImpressaoOpcoes
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlButtom)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.MaximumSize = New System.Drawing.Size(380, 504)
        Me.Size = New System.Drawing.Size(350, 56)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        Me.pnlButtom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button

    Private WithEvents pnlContent As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents pnlButtom As Gizmox.WebGUI.Forms.Panel
End Class
