<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_TodasDisciplinasDoAluno
    Inherits InovarMais.Core.Web.UserControlBase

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
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnNao)
        GroupBox2.Controls.Add(Me.rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Todas as disciplinas"
        '
        'rbtnNao
        '
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 3
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "da turma"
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
        Me.rbtnSim.TabIndex = 2
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "do aluno"
        '
        'PreImpressao_TodasDisciplinasDoAluno
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton

End Class
