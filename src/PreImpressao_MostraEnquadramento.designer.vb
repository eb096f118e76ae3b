<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_MostraEnquadramento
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
        Me.gbTitulo = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbTitulo.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTitulo
        '
        Me.gbTitulo.Controls.Add(Me.rbtnSim)
        Me.gbTitulo.Controls.Add(Me.rbtnNao)
        Me.gbTitulo.CustomTemplate = "TemporarioTitulo"
        Me.gbTitulo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTitulo.ForeColor = System.Drawing.Color.Blue
        Me.gbTitulo.Location = New System.Drawing.Point(5, 2)
        Me.gbTitulo.Name = "gbTitulo"
        Me.gbTitulo.Size = New System.Drawing.Size(313, 69)
        Me.gbTitulo.TabIndex = 4
        Me.gbTitulo.TabStop = False
        Me.gbTitulo.Text = "Incluir enquadramento da relação do EE com o aluno"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(71, 38)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 5
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'rbtnNao
        '
        Me.rbtnNao.Checked = True
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(172, 38)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 6
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'PreImpressao_MostraEnquadramento
        '
        Me.Controls.Add(Me.gbTitulo)
        Me.Size = New System.Drawing.Size(325, 71)
        Me.gbTitulo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents gbTitulo As Gizmox.WebGUI.Forms.GroupBox

End Class
