<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DateLabel
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox WebGUI (Windows) Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.msktxtDate = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'msktxtDataNascimento
        '
        Me.msktxtDate.BackColor = System.Drawing.Color.White
        Me.msktxtDate.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.msktxtDate.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.msktxtDate.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.msktxtDate.CustomTemplate = "TemporarioMaskedTextBox"
        Me.msktxtDate.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msktxtDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.msktxtDate.Location = New System.Drawing.Point(0, 0)
        Me.msktxtDate.Name = "msktxtDataNascimento"
        Me.msktxtDate.Size = New System.Drawing.Size(81, 21)
        Me.msktxtDate.TabIndex = 7
        Me.msktxtDate.Text = "__-__-____"
        Me.msktxtDate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DateLabel
        '
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.msktxtDate)
        Me.Size = New System.Drawing.Size(81, 21)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents msktxtDate As Gizmox.WebGUI.Forms.Label
End Class
