<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ListaTempos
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
        Me.btnInfoHorario = New Gizmox.WebGUI.Forms.Button()
        Me.btnInfoFixo = New Gizmox.WebGUI.Forms.Button()
        Me.rbtnFixo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnHorario = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.gbTitulo.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTitulo
        '
        Me.gbTitulo.Controls.Add(Me.btnInfoHorario)
        Me.gbTitulo.Controls.Add(Me.btnInfoFixo)
        Me.gbTitulo.Controls.Add(Me.rbtnFixo)
        Me.gbTitulo.Controls.Add(Me.rbtnHorario)
        Me.gbTitulo.CustomTemplate = "TemporarioTitulo"
        Me.gbTitulo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTitulo.ForeColor = System.Drawing.Color.Blue
        Me.gbTitulo.Location = New System.Drawing.Point(5, 2)
        Me.gbTitulo.Name = "gbTitulo"
        Me.gbTitulo.Size = New System.Drawing.Size(313, 48)
        Me.gbTitulo.TabIndex = 4
        Me.gbTitulo.TabStop = False
        Me.gbTitulo.Text = "Lista de tempos"
        '
        'btnInfoHorario
        '
        Me.btnInfoHorario.CustomTemplate = "BtnInformation"
        Me.btnInfoHorario.Location = New System.Drawing.Point(244, 21)
        Me.btnInfoHorario.Name = "btnInfoHorario"
        Me.btnInfoHorario.Size = New System.Drawing.Size(18, 18)
        Me.btnInfoHorario.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnInfoHorario, "Clique para mais informação")
        '
        'btnInfoFixo
        '
        Me.btnInfoFixo.CustomTemplate = "BtnInformation"
        Me.btnInfoFixo.Location = New System.Drawing.Point(102, 21)
        Me.btnInfoFixo.Name = "btnInfoFixo"
        Me.btnInfoFixo.Size = New System.Drawing.Size(18, 18)
        Me.btnInfoFixo.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.btnInfoFixo, "Clique para mais informação")
        '
        'rbtnFixo
        '
        Me.rbtnFixo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnFixo.Checked = True
        Me.rbtnFixo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnFixo.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnFixo.ForeColor = System.Drawing.Color.Blue
        Me.rbtnFixo.Location = New System.Drawing.Point(53, 19)
        Me.rbtnFixo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnFixo.Name = "rbtnFixo"
        Me.rbtnFixo.Size = New System.Drawing.Size(49, 23)
        Me.rbtnFixo.TabIndex = 5
        Me.rbtnFixo.Tag = "1"
        Me.rbtnFixo.Text = "Fixo"
        '
        'rbtnHorario
        '
        Me.rbtnHorario.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnHorario.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnHorario.ForeColor = System.Drawing.Color.Blue
        Me.rbtnHorario.Location = New System.Drawing.Point(179, 19)
        Me.rbtnHorario.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnHorario.Name = "rbtnHorario"
        Me.rbtnHorario.Size = New System.Drawing.Size(65, 23)
        Me.rbtnHorario.TabIndex = 6
        Me.rbtnHorario.Tag = "2"
        Me.rbtnHorario.Text = "Horário"
        '
        'PreImpressao_ListaTempos
        '
        Me.Controls.Add(Me.gbTitulo)
        Me.Size = New System.Drawing.Size(325, 55)
        Me.gbTitulo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtnFixo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnHorario As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents gbTitulo As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents btnInfoHorario As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnInfoFixo As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip

End Class
