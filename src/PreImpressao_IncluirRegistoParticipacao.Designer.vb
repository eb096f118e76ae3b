<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_IncluirRegistoParticipacao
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
        Me.gbTitulo = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.gbTitulo.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTitulo
        '
        Me.gbTitulo.Controls.Add(Me.Label1)
        Me.gbTitulo.Controls.Add(Me.rbtnSim)
        Me.gbTitulo.Controls.Add(Me.rbtnNao)
        Me.gbTitulo.CustomTemplate = "TemporarioTitulo"
        Me.gbTitulo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTitulo.ForeColor = System.Drawing.Color.Blue
        Me.gbTitulo.Location = New System.Drawing.Point(5, 5)
        Me.gbTitulo.Name = "gbTitulo"
        Me.gbTitulo.Size = New System.Drawing.Size(313, 75)
        Me.gbTitulo.TabIndex = 4
        Me.gbTitulo.TabStop = False
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(73, 44)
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
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 44)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 6
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.White
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(307, 33)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Incluir registo de participação em representação dos pares em órgãos ou em ativid" & _
    "ades/projetos"
        '
        'PreImpressao_IncluirRegistoParticipacao
        '
        Me.Controls.Add(Me.gbTitulo)
        Me.Size = New System.Drawing.Size(328, 90)
        Me.gbTitulo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents gbTitulo As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label

End Class
