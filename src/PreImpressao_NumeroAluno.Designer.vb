<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PreImpressao_NumeroAluno
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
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
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtnOrdem = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnProcesso = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnOrdem)
        GroupBox2.Controls.Add(Me.rbtnProcesso)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Número do aluno"
        '
        'rbtnOrdem
        '
        Me.rbtnOrdem.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnOrdem.ForeColor = System.Drawing.Color.Blue
        Me.rbtnOrdem.Location = New System.Drawing.Point(174, 24)
        Me.rbtnOrdem.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnOrdem.Name = "rbtnOrdem"
        Me.rbtnOrdem.Size = New System.Drawing.Size(121, 24)
        Me.rbtnOrdem.TabIndex = 3
        Me.rbtnOrdem.Tag = "2"
        Me.rbtnOrdem.Text = "Ordem na turma"
        '
        'rbtnProcesso
        '
        Me.rbtnProcesso.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnProcesso.Checked = True
        Me.rbtnProcesso.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnProcesso.ForeColor = System.Drawing.Color.Blue
        Me.rbtnProcesso.Location = New System.Drawing.Point(43, 24)
        Me.rbtnProcesso.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnProcesso.Name = "rbtnProcesso"
        Me.rbtnProcesso.Size = New System.Drawing.Size(86, 24)
        Me.rbtnProcesso.TabIndex = 2
        Me.rbtnProcesso.Tag = "1"
        Me.rbtnProcesso.Text = "Processo"
        '
        'PreImpressao_NumeroAluno
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtnOrdem As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnProcesso As Gizmox.WebGUI.Forms.RadioButton
End Class
