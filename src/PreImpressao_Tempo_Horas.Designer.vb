<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_Tempo_Horas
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
Me.rbtInicioTermo = New Gizmox.WebGUI.Forms.RadioButton()
Me.rbtTempo = New Gizmox.WebGUI.Forms.RadioButton()
Dim GroupBox3 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
GroupBox3.SuspendLayout()
Me.SuspendLayout()
'
'GroupBox3
'
GroupBox3.Controls.Add(Me.rbtInicioTermo)
GroupBox3.Controls.Add(Me.rbtTempo)
GroupBox3.CustomTemplate = "TemporarioTitulo"
GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
GroupBox3.ForeColor = System.Drawing.Color.Blue
GroupBox3.Location = New System.Drawing.Point(5, 5)
GroupBox3.Name = "GroupBox1"
GroupBox3.Size = New System.Drawing.Size(313, 60)
GroupBox3.TabIndex = 4
GroupBox3.TabStop = False
GroupBox3.Text = "Tempos"
'
'rbtInicioTermo
'
Me.rbtInicioTermo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
Me.rbtInicioTermo.Checked = True
Me.rbtInicioTermo.CustomTemplate = "TemporarioRadioButtonStyler"
Me.rbtInicioTermo.ForeColor = System.Drawing.Color.Blue
Me.rbtInicioTermo.Location = New System.Drawing.Point(21, 24)
Me.rbtInicioTermo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
Me.rbtInicioTermo.Name = "rbtInicioTermo"
Me.rbtInicioTermo.Size = New System.Drawing.Size(171, 24)
Me.rbtInicioTermo.TabIndex = 2
Me.rbtInicioTermo.Tag = "1"
Me.rbtInicioTermo.Text = "Hora início - Hora termo"
'
'rbtTempo
'
Me.rbtTempo.CustomTemplate = "TemporarioRadioButtonStyler"
Me.rbtTempo.ForeColor = System.Drawing.Color.Blue
Me.rbtTempo.Location = New System.Drawing.Point(206, 24)
Me.rbtTempo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
Me.rbtTempo.Name = "rbtTempo"
Me.rbtTempo.Size = New System.Drawing.Size(101, 24)
Me.rbtTempo.TabIndex = 3
Me.rbtTempo.Tag = "2"
Me.rbtTempo.Text = "Tempo letivo"
'
'PreImpressao_Tempo_Horas
'
Me.Controls.Add(GroupBox3)
Me.Size = New System.Drawing.Size(328, 72)
GroupBox3.ResumeLayout(False)
Me.ResumeLayout(False)

End Sub
    Private WithEvents rbtInicioTermo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtTempo As Gizmox.WebGUI.Forms.RadioButton

End Class
