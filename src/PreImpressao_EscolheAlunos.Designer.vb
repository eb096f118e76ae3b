<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_EscolheAlunos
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
        Me.rbSelecionado = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbTodosTurma = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbTodos = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbSelecionado)
        GroupBox2.Controls.Add(Me.rbTodosTurma)
        GroupBox2.Controls.Add(Me.rbTodos)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 97)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Alunos"
        '
        'rbSelecionado
        '
        Me.rbSelecionado.Checked = True
        Me.rbSelecionado.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbSelecionado.Location = New System.Drawing.Point(31, 19)
        Me.rbSelecionado.Name = "rbSelecionado"
        Me.rbSelecionado.Size = New System.Drawing.Size(152, 17)
        Me.rbSelecionado.TabIndex = 0
        Me.rbSelecionado.Text = "Aluno selecionado"
        '
        'rbTodosTurma
        '
        Me.rbTodosTurma.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbTodosTurma.Location = New System.Drawing.Point(31, 45)
        Me.rbTodosTurma.Name = "rbTodosTurma"
        Me.rbTodosTurma.Size = New System.Drawing.Size(152, 17)
        Me.rbTodosTurma.TabIndex = 0
        Me.rbTodosTurma.Text = "Todos da turma"
        '
        'rbTodos
        '
        Me.rbTodos.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbTodos.Location = New System.Drawing.Point(30, 71)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(152, 17)
        Me.rbTodos.TabIndex = 0
        Me.rbTodos.Text = "Todos"
        '
        'PreImpressao_EscolheAlunos
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 108)
        Me.Text = "PreImpressao_MesAno"
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rbTodos As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbSelecionado As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbTodosTurma As Gizmox.WebGUI.Forms.RadioButton
End Class
