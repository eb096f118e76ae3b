<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_RegistoEmBranco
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
        Me.ckbImp = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ckbImp
        '
        Me.ckbImp.AutoSize = True
        Me.ckbImp.CustomTemplate = "TemporarioCheckBox"
        Me.ckbImp.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbImp.ForeColor = System.Drawing.Color.Blue
        Me.ckbImp.Location = New System.Drawing.Point(75, 10)
        Me.ckbImp.Name = "ckbImp"
        Me.ckbImp.Size = New System.Drawing.Size(163, 20)
        Me.ckbImp.TabIndex = 0
        Me.ckbImp.Text = "Imprimir registo em branco"
        '
        'PreImpressao_RegistoEmBranco
        '
        Me.Controls.Add(Me.ckbImp)
        Me.Size = New System.Drawing.Size(328, 43)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbImp As Gizmox.WebGUI.Forms.CheckBox

End Class
