<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_TipoPontualidade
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
Me.chkDH = New Gizmox.WebGUI.Forms.CheckBox()
Me.chkFHE = New Gizmox.WebGUI.Forms.CheckBox()
Me.chkFH = New Gizmox.WebGUI.Forms.CheckBox()
Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
GroupBox1.SuspendLayout()
Me.SuspendLayout()
'
'GroupBox1
'
GroupBox1.Controls.Add(Me.chkDH)
GroupBox1.Controls.Add(Me.chkFHE)
GroupBox1.Controls.Add(Me.chkFH)
GroupBox1.CustomTemplate = "TemporarioTitulo"
GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
GroupBox1.ForeColor = System.Drawing.Color.Blue
GroupBox1.Location = New System.Drawing.Point(5, 5)
GroupBox1.Name = "GroupBox1"
GroupBox1.Size = New System.Drawing.Size(313, 60)
GroupBox1.TabIndex = 2
GroupBox1.TabStop = False
GroupBox1.Text = "Tipo de pontualidade"
'
'chkDH
'
Me.chkDH.CustomTemplate = "TemporarioCheckBox"
Me.chkDH.ForeColor = System.Drawing.Color.Blue
Me.chkDH.Location = New System.Drawing.Point(199, 23)
Me.chkDH.Name = "chkDH"
Me.chkDH.Size = New System.Drawing.Size(105, 24)
Me.chkDH.TabIndex = 2
Me.chkDH.Text = "Dentro da hora"
'
'chkFHE
'
Me.chkFHE.CustomTemplate = "TemporarioCheckBox"
Me.chkFHE.ForeColor = System.Drawing.Color.Blue
Me.chkFHE.Location = New System.Drawing.Point(22, 33)
Me.chkFHE.Name = "chkFHE"
Me.chkFHE.Size = New System.Drawing.Size(162, 24)
Me.chkFHE.TabIndex = 1
Me.chkFHE.Text = "Fora da hora com exceção"
'
'chkFH
'
Me.chkFH.CustomTemplate = "TemporarioCheckBox"
Me.chkFH.ForeColor = System.Drawing.Color.Blue
Me.chkFH.Location = New System.Drawing.Point(22, 14)
Me.chkFH.Name = "chkFH"
Me.chkFH.Size = New System.Drawing.Size(162, 24)
Me.chkFH.TabIndex = 0
Me.chkFH.Text = "Fora da hora"
'
'PreImpressao_TipoPontualidade
'
Me.Controls.Add(GroupBox1)
Me.Size = New System.Drawing.Size(328, 72)
GroupBox1.ResumeLayout(False)
Me.ResumeLayout(False)

End Sub
    Private WithEvents chkDH As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkFHE As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkFH As Gizmox.WebGUI.Forms.CheckBox
End Class
