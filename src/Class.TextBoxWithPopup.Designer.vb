<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextBoxWithPopup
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

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlActions = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlShowPopup = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlTxt = New Gizmox.WebGUI.Forms.Panel()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.pnlActions.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlActions
        '
        Me.pnlActions.Controls.Add(Me.pnlShowPopup)
        Me.pnlActions.Dock = Gizmox.WebGUI.Forms.DockStyle.Right
        Me.pnlActions.Location = New System.Drawing.Point(284, 0)
        Me.pnlActions.Name = "pnlActions"
        Me.pnlActions.Size = New System.Drawing.Size(22, 48)
        Me.pnlActions.TabIndex = 1
        '
        'pnlShowPopup
        '
        Me.pnlShowPopup.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pnlShowPopup.Location = New System.Drawing.Point(0, 0)
        Me.pnlShowPopup.Name = "pnlShowPopup"
        Me.pnlShowPopup.Size = New System.Drawing.Size(22, 48)
        Me.pnlShowPopup.TabIndex = 0
        Me.ToolTip1.SetToolTip(Me.pnlShowPopup, "Expandir")
        '
        'pnlTxt
        '
        Me.pnlTxt.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pnlTxt.Location = New System.Drawing.Point(0, 0)
        Me.pnlTxt.Name = "pnlTxt"
        Me.pnlTxt.Size = New System.Drawing.Size(284, 48)
        Me.pnlTxt.TabIndex = 2
        '
        'TextBoxWithPopup
        '
        Me.Controls.Add(Me.pnlTxt)
        Me.Controls.Add(Me.pnlActions)
        Me.Size = New System.Drawing.Size(301, 48)
        Me.pnlActions.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlActions As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlShowPopup As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlTxt As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
