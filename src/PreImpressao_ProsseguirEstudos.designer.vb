<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ProsseguirEstudos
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
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Dim gb As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb
        '
        gb.Controls.Add(Me.rbtnSim)
        gb.Controls.Add(Me.rbtnNao)
        gb.CustomTemplate = "TemporarioTitulo"
        gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gb.ForeColor = System.Drawing.Color.Blue
        gb.Location = New System.Drawing.Point(5, 5)
        gb.Name = "gbTitulo"
        gb.Size = New System.Drawing.Size(313, 60)
        gb.TabIndex = 4
        gb.TabStop = False
        gb.Text = "Prosseguir os estudos"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.Checked = True
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 5
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'rbtnNao
        '
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 6
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'PreImpressao_ProsseguirEstudos
        '
        Me.Controls.Add(gb)
        Me.Size = New System.Drawing.Size(328, 72)
        gb.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
End Class
