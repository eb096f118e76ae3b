<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataGridViewCheckAll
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

	'NOTE: The following procedure is required by the component model
	'It can be modified using the component model.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.chkAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'chkAll
        '
        Me.chkAll.CustomTemplate = "TemporarioCheckBox"
        Me.chkAll.Location = New System.Drawing.Point(5, 4)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(15, 15)
        Me.chkAll.TabIndex = 0
        '
        'DataGridViewCheckAll
        '
        Me.Controls.Add(Me.chkAll)
        Me.Size = New System.Drawing.Size(24, 24)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents chkAll As Gizmox.WebGUI.Forms.CheckBox

End Class
