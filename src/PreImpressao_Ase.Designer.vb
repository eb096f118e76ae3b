<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_Ase
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Visual Basic Form Designer
    'It can be modified using the Visual Basic Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbMoral = New Gizmox.WebGUI.Forms.GroupBox()
        Me.gbMoral.SuspendLayout
        Me.SuspendLayout
        '
        'rbtSim
        '
        Me.rbtSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.rbtSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtSim.Name = "rbtSim"
        Me.rbtSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtSim.TabIndex = 0
        Me.rbtSim.Tag = "1"
        Me.rbtSim.Text = "Sim"
        '
        'rbtNao
        '
        Me.rbtNao.Checked = true
        Me.rbtNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.rbtNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtNao.Name = "rbtNao"
        Me.rbtNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtNao.TabIndex = 1
        Me.rbtNao.Tag = "2"
        Me.rbtNao.Text = "Não"
        '
        'gbMoral
        '
        Me.gbMoral.Controls.Add(Me.rbtSim)
        Me.gbMoral.Controls.Add(Me.rbtNao)
        Me.gbMoral.CustomTemplate = "TemporarioTitulo"
        Me.gbMoral.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbMoral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.gbMoral.ForeColor = System.Drawing.Color.Blue
        Me.gbMoral.Location = New System.Drawing.Point(5, 5)
        Me.gbMoral.Name = "gbMoral"
        Me.gbMoral.Size = New System.Drawing.Size(313, 60)
        Me.gbMoral.TabIndex = 0
        Me.gbMoral.TabStop = false
        Me.gbMoral.Text = "Imprimir escalão ASE"
        '
        'PreImpressao_Ase
        '
        Me.Controls.Add(Me.gbMoral)
        Me.Location = New System.Drawing.Point(5, 5)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gbMoral.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Private WithEvents rbtSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbMoral As Gizmox.WebGUI.Forms.GroupBox
End Class
