<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JTextBox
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
        Me.pnlBottom = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlContent = New Gizmox.WebGUI.Forms.Panel()
        Me.txt = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnConfirm = New Gizmox.WebGUI.Forms.Button()
        Me.pnlBottom.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.btnConfirm)
        Me.pnlBottom.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 269)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(473, 40)
        Me.pnlBottom.TabIndex = 0
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.txt)
        Me.pnlContent.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pnlContent.DockPadding.All = 5
        Me.pnlContent.Location = New System.Drawing.Point(0, 0)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.pnlContent.Size = New System.Drawing.Size(473, 269)
        Me.pnlContent.TabIndex = 1
        '
        'txt
        '
        Me.txt.AllowDrag = False
        Me.txt.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.txt.Location = New System.Drawing.Point(5, 5)
        Me.txt.Multiline = True
        Me.txt.Name = "txt"
        Me.txt.Size = New System.Drawing.Size(463, 259)
        Me.txt.TabIndex = 0
        '
        'btnConfirm
        '
        Me.btnConfirm.CustomTemplate = "BtSoTexto"
        Me.btnConfirm.Location = New System.Drawing.Point(393, 8)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(75, 23)
        Me.btnConfirm.TabIndex = 0
        Me.btnConfirm.Text = "Confirmar"
        '
        'JTextBox
        '
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlBottom)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(473, 309)
        Me.Text = "JTextBox"
        Me.CustomTemplate = "PopUpMove"
        Me.pnlBottom.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlBottom As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlContent As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents txt As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnConfirm As Gizmox.WebGUI.Forms.Button
End Class
