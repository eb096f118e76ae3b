<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_EpocaApoio
  Inherits Gizmox.WebGUI.Forms.UserControl

  'UserControl1 overrides dispose to clean up the component list.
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
    Me.cbxEpocas = New Gizmox.WebGUI.Forms.ComboBox()
    Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
    GroupBox2.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox2
    '
    GroupBox2.Controls.Add(Me.cbxEpocas)
    GroupBox2.CustomTemplate = "TemporarioTitulo"
    GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
    GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    GroupBox2.ForeColor = System.Drawing.Color.Blue
    GroupBox2.Location = New System.Drawing.Point(5, 5)
    GroupBox2.Name = "GroupBox2"
    GroupBox2.Size = New System.Drawing.Size(313, 64)
    GroupBox2.TabIndex = 3
    GroupBox2.TabStop = False
    GroupBox2.Text = "Épocas"
    '
    'cbxEpocas
    '
    Me.cbxEpocas.AllowDrag = False
    Me.cbxEpocas.CustomTemplate = "TemporarioComboBox"
    Me.cbxEpocas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
    Me.cbxEpocas.FormattingEnabled = True
    Me.cbxEpocas.Location = New System.Drawing.Point(24, 26)
    Me.cbxEpocas.Name = "cbxEpocas"
    Me.cbxEpocas.Size = New System.Drawing.Size(261, 21)
    Me.cbxEpocas.TabIndex = 0
    '
    'PreImpressao_EpocaApoio
    '
    Me.Controls.Add(GroupBox2)
    Me.Size = New System.Drawing.Size(328, 78)
    GroupBox2.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents cbxEpocas As Gizmox.WebGUI.Forms.ComboBox
End Class
