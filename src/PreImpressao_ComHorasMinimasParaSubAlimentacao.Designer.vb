<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ComHorasMinimasParaSubAlimentacao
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtnComMinimoHoras = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'rbtnComMinimoHoras
        '
        Me.rbtnComMinimoHoras.Checked = True
        Me.rbtnComMinimoHoras.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.rbtnComMinimoHoras.CustomTemplate = "TemporarioCheckBox"
        Me.rbtnComMinimoHoras.ForeColor = System.Drawing.Color.Blue
        Me.rbtnComMinimoHoras.Location = New System.Drawing.Point(5, 5)
        Me.rbtnComMinimoHoras.Name = "rbtnComMinimoHoras"
        Me.rbtnComMinimoHoras.Size = New System.Drawing.Size(202, 24)
        Me.rbtnComMinimoHoras.TabIndex = 2
        Me.rbtnComMinimoHoras.Text = "Validar nº mínimo de horas"
        '
        'PreImpressao_ComHorasMinimasParaSubAlimentacao
        '
        Me.Controls.Add(Me.rbtnComMinimoHoras)
        Me.Size = New System.Drawing.Size(328, 35)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnComMinimoHoras As Gizmox.WebGUI.Forms.CheckBox

End Class
