<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DigitosCC_DataValidade
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'The Web Form Designer requires the following procedure
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ckbImp = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ckbImp
        '
        Me.ckbImp.AutoSize = True
        Me.ckbImp.CustomTemplate = "TemporarioCheckBox"
        Me.ckbImp.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbImp.ForeColor = System.Drawing.Color.Blue
        Me.ckbImp.Location = New System.Drawing.Point(5, 12)
        Me.ckbImp.Name = "ckbImp"
        Me.ckbImp.Size = New System.Drawing.Size(313, 20)
        Me.ckbImp.TabIndex = 0
        Me.ckbImp.Text = "Não mostrar os últimos 4 dígitos do CC e data de validade"
        '
        'PreImpressao_DigitosCC_DataValidade
        '
        Me.Controls.Add(Me.ckbImp)
        Me.Size = New System.Drawing.Size(322, 50)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbImp As Gizmox.WebGUI.Forms.CheckBox

End Class
