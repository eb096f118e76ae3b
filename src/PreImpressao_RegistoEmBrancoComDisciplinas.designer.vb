<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_RegistoEmBrancoComDisciplinas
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
        Me.ckbImp = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkImpDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.rbtPag1 = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtPag2 = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtPag3 = New Gizmox.WebGUI.Forms.RadioButton()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ckbImp
        '
        Me.ckbImp.AutoSize = True
        Me.ckbImp.CustomTemplate = "TemporarioCheckBox"
        Me.ckbImp.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbImp.ForeColor = System.Drawing.Color.Blue
        Me.ckbImp.Location = New System.Drawing.Point(13, 10)
        Me.ckbImp.Name = "ckbImp"
        Me.ckbImp.Size = New System.Drawing.Size(163, 20)
        Me.ckbImp.TabIndex = 0
        Me.ckbImp.Text = "Imprimir registo em branco"
        '
        'chkImpDisciplinas
        '
        Me.chkImpDisciplinas.AutoSize = True
        Me.chkImpDisciplinas.CustomTemplate = "TemporarioCheckBox"
        Me.chkImpDisciplinas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkImpDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.chkImpDisciplinas.Location = New System.Drawing.Point(13, 32)
        Me.chkImpDisciplinas.Name = "chkImpDisciplinas"
        Me.chkImpDisciplinas.Size = New System.Drawing.Size(288, 20)
        Me.chkImpDisciplinas.TabIndex = 0
        Me.chkImpDisciplinas.Text = "Imprimir registo em branco (com disciplinas e curso)"
        '
        'rbtPag1
        '
        Me.rbtPag1.Checked = True
        Me.rbtPag1.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPag1.Location = New System.Drawing.Point(24, 19)
        Me.rbtPag1.Name = "rbtPag1"
        Me.rbtPag1.Size = New System.Drawing.Size(69, 17)
        Me.rbtPag1.TabIndex = 1
        Me.rbtPag1.Text = "1 página"
        '
        'rbtPag2
        '
        Me.rbtPag2.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPag2.Location = New System.Drawing.Point(103, 19)
        Me.rbtPag2.Name = "rbtPag2"
        Me.rbtPag2.Size = New System.Drawing.Size(78, 17)
        Me.rbtPag2.TabIndex = 1
        Me.rbtPag2.Text = "2 páginas"
        '
        'rbtPag3
        '
        Me.rbtPag3.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPag3.Location = New System.Drawing.Point(190, 19)
        Me.rbtPag3.Name = "rbtPag3"
        Me.rbtPag3.Size = New System.Drawing.Size(75, 17)
        Me.rbtPag3.TabIndex = 1
        Me.rbtPag3.Text = "3 páginas"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtPag3)
        Me.GroupBox1.Controls.Add(Me.rbtPag1)
        Me.GroupBox1.Controls.Add(Me.rbtPag2)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(13, 57)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(287, 46)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "N.º páginas"
        Me.GroupBox1.Visible = False
        '
        'PreImpressao_RegistoEmBrancoComDisciplinas
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkImpDisciplinas)
        Me.Controls.Add(Me.ckbImp)
        Me.Size = New System.Drawing.Size(302, 105)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ckbImp As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkImpDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents rbtPag1 As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbtPag2 As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbtPag3 As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox

End Class
