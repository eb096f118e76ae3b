<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ModeloWordAPartir2022
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Gizmox WebGUI Form Designer
    'It can be modified using the Gizmox WebGUI Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ckbModeloAPartir2022 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'ckbModeloAPartir2022
        '
        Me.ckbModeloAPartir2022.AutoSize = True
        Me.ckbModeloAPartir2022.CustomTemplate = "TemporarioCheckBox"
        Me.ckbModeloAPartir2022.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbModeloAPartir2022.ForeColor = System.Drawing.Color.Blue
        Me.ckbModeloAPartir2022.Location = New System.Drawing.Point(5, 4)
        Me.ckbModeloAPartir2022.Name = "ckbModeloAPartir2022"
        Me.ckbModeloAPartir2022.Size = New System.Drawing.Size(324, 36)
        Me.ckbModeloAPartir2022.TabIndex = 0
        Me.ckbModeloAPartir2022.Text = "Modelo da Portaria 194/2021, de 17 de setembro" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(para obter QR Code e outro" & _
    "s, seguir instruções da DGEEC)"
        '
        'PreImpressao_ModeloWordAPartir2022
        '
        Me.Controls.Add(Me.ckbModeloAPartir2022)
        Me.Size = New System.Drawing.Size(328, 45)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbModeloAPartir2022 As Gizmox.WebGUI.Forms.CheckBox
End Class
