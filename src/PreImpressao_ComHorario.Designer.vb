<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ComHorario
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtnSemHorario = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnComHorario = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnSemHorario)
        GroupBox2.Controls.Add(Me.rbtnComHorario)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Com horário"
        '
        'rbtnSemHorario
        '
        Me.rbtnSemHorario.Checked = True
        Me.rbtnSemHorario.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSemHorario.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSemHorario.Location = New System.Drawing.Point(176, 24)
        Me.rbtnSemHorario.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSemHorario.Name = "rbtnSemHorario"
        Me.rbtnSemHorario.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSemHorario.TabIndex = 3
        Me.rbtnSemHorario.Tag = "2"
        Me.rbtnSemHorario.Text = "Não"
        '
        'rbtnComHorario
        '
        Me.rbtnComHorario.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnComHorario.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnComHorario.ForeColor = System.Drawing.Color.Blue
        Me.rbtnComHorario.Location = New System.Drawing.Point(73, 24)
        Me.rbtnComHorario.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnComHorario.Name = "rbtnComHorario"
        Me.rbtnComHorario.Size = New System.Drawing.Size(75, 24)
        Me.rbtnComHorario.TabIndex = 2
        Me.rbtnComHorario.Tag = "1"
        Me.rbtnComHorario.Text = "Sim"
        '
        'PreImpressao_ComHorario
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtnSemHorario As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnComHorario As Gizmox.WebGUI.Forms.RadioButton
End Class
