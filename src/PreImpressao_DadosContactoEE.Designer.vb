<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DadosContactoEE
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
    Me.ckbIncluirDadosContactoEE = New Gizmox.WebGUI.Forms.CheckBox()
    Me.SuspendLayout()
    '
    'ckbIncluirDadosContactoEE
    '
    Me.ckbIncluirDadosContactoEE.AutoSize = True
    Me.ckbIncluirDadosContactoEE.CustomTemplate = "TemporarioCheckBox"
    Me.ckbIncluirDadosContactoEE.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.ckbIncluirDadosContactoEE.ForeColor = System.Drawing.Color.Blue
    Me.ckbIncluirDadosContactoEE.Location = New System.Drawing.Point(8, 33)
    Me.ckbIncluirDadosContactoEE.Name = "ckbIncluirDadosContactoEE"
    Me.ckbIncluirDadosContactoEE.Size = New System.Drawing.Size(303, 20)
    Me.ckbIncluirDadosContactoEE.TabIndex = 0
    Me.ckbIncluirDadosContactoEE.Text = "Incluir dados de contacto do encarregado de educação"
    '
    'PreImpressao_DadosContactoEE
    '
    Me.Controls.Add(Me.ckbIncluirDadosContactoEE)
    Me.Size = New System.Drawing.Size(328, 87)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents ckbIncluirDadosContactoEE As Gizmox.WebGUI.Forms.CheckBox
End Class
