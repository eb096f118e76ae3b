<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_FormatoNomeAluno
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
    Me.rbtnCompleto = New Gizmox.WebGUI.Forms.RadioButton()
    Me.rbtnAbreviado = New Gizmox.WebGUI.Forms.RadioButton()
    Me.rbtnOmitido = New Gizmox.WebGUI.Forms.RadioButton()
    Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
    GroupBox2.SuspendLayout()
    Me.SuspendLayout()
    '
    'GroupBox2
    '
    GroupBox2.Controls.Add(Me.rbtnOmitido)
    GroupBox2.Controls.Add(Me.rbtnCompleto)
    GroupBox2.Controls.Add(Me.rbtnAbreviado)
    GroupBox2.CustomTemplate = "TemporarioTitulo"
    GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
    GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    GroupBox2.ForeColor = System.Drawing.Color.Blue
    GroupBox2.Location = New System.Drawing.Point(5, 5)
    GroupBox2.Name = "GroupBox2"
    GroupBox2.Size = New System.Drawing.Size(313, 60)
    GroupBox2.TabIndex = 3
    GroupBox2.TabStop = False
    GroupBox2.Text = "Formato do nome"
    '
    'rbtnCompleto
    '
    Me.rbtnCompleto.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtnCompleto.ForeColor = System.Drawing.Color.Blue
    Me.rbtnCompleto.Location = New System.Drawing.Point(127, 23)
    Me.rbtnCompleto.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtnCompleto.Name = "rbtnCompleto"
    Me.rbtnCompleto.Size = New System.Drawing.Size(75, 24)
    Me.rbtnCompleto.TabIndex = 3
    Me.rbtnCompleto.Tag = "2"
    Me.rbtnCompleto.Text = "Completo"
    '
    'rbtnAbreviado
    '
    Me.rbtnAbreviado.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
    Me.rbtnAbreviado.Checked = True
    Me.rbtnAbreviado.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtnAbreviado.ForeColor = System.Drawing.Color.Blue
    Me.rbtnAbreviado.Location = New System.Drawing.Point(15, 23)
    Me.rbtnAbreviado.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtnAbreviado.Name = "rbtnAbreviado"
    Me.rbtnAbreviado.Size = New System.Drawing.Size(75, 24)
    Me.rbtnAbreviado.TabIndex = 2
    Me.rbtnAbreviado.Tag = "1"
    Me.rbtnAbreviado.Text = "Abreviado"
    '
    'rbtnOmitido
    '
    Me.rbtnOmitido.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtnOmitido.ForeColor = System.Drawing.Color.Blue
    Me.rbtnOmitido.Location = New System.Drawing.Point(236, 23)
    Me.rbtnOmitido.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtnOmitido.Name = "rbtnOmitido"
    Me.rbtnOmitido.Size = New System.Drawing.Size(62, 24)
    Me.rbtnOmitido.TabIndex = 3
    Me.rbtnOmitido.Tag = "2"
    Me.rbtnOmitido.Text = "Omitido"
    '
    'PreImpressao_FormatoNomeAluno
    '
    Me.Controls.Add(GroupBox2)
    Me.Size = New System.Drawing.Size(328, 72)
    GroupBox2.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Private WithEvents rbtnCompleto As Gizmox.WebGUI.Forms.RadioButton
  Private WithEvents rbtnAbreviado As Gizmox.WebGUI.Forms.RadioButton
  Private WithEvents rbtnOmitido As Gizmox.WebGUI.Forms.RadioButton
End Class
