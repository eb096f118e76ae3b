<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_EscolheAlunosComIntervalo
    Inherits Gizmox.WebGUI.Forms.UserControl

    'Gizmox.WebGUI.Forms.UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Gizmox WebGUI Form Designer
    'It can be modified using the Gizmox WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbSelecionado = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbTodosTurma = New Gizmox.WebGUI.Forms.RadioButton()
        Me.pnlIntervalo = New Gizmox.WebGUI.Forms.Panel()
        Me.txtMax = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.txtMin = New Gizmox.WebGUI.Forms.TextBox()
        Me.rbIntervalo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbTodos = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.pnlIntervalo.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbSelecionado)
        GroupBox2.Controls.Add(Me.rbTodosTurma)
        GroupBox2.Controls.Add(Me.pnlIntervalo)
        GroupBox2.Controls.Add(Me.rbIntervalo)
        GroupBox2.Controls.Add(Me.rbTodos)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 157)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Alunos"
        '
        'rbSelecionado
        '
        Me.rbSelecionado.Checked = True
        Me.rbSelecionado.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbSelecionado.Location = New System.Drawing.Point(31, 22)
        Me.rbSelecionado.Name = "rbSelecionado"
        Me.rbSelecionado.Size = New System.Drawing.Size(234, 17)
        Me.rbSelecionado.TabIndex = 0
        Me.rbSelecionado.Text = "Aluno selecionado"
        '
        'rbTodosTurma
        '
        Me.rbTodosTurma.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbTodosTurma.Location = New System.Drawing.Point(31, 48)
        Me.rbTodosTurma.Name = "rbTodosTurma"
        Me.rbTodosTurma.Size = New System.Drawing.Size(234, 17)
        Me.rbTodosTurma.TabIndex = 0
        Me.rbTodosTurma.Text = "Todos da turma"
        '
        'pnlIntervalo
        '
        Me.pnlIntervalo.Controls.Add(Me.txtMax)
        Me.pnlIntervalo.Controls.Add(Me.Label1)
        Me.pnlIntervalo.Controls.Add(Me.txtMin)
        Me.pnlIntervalo.Location = New System.Drawing.Point(30, 120)
        Me.pnlIntervalo.Name = "pnlIntervalo"
        Me.pnlIntervalo.Size = New System.Drawing.Size(255, 23)
        Me.pnlIntervalo.TabIndex = 4
        Me.pnlIntervalo.Visible = False
        '
        'txtMax
        '
        Me.txtMax.AllowDrag = False
        Me.txtMax.Location = New System.Drawing.Point(133, 0)
        Me.txtMax.Name = "txtMax"
        Me.txtMax.Size = New System.Drawing.Size(102, 20)
        Me.txtMax.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(111, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(13, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "a"
        '
        'txtMin
        '
        Me.txtMin.AllowDrag = False
        Me.txtMin.Location = New System.Drawing.Point(1, 0)
        Me.txtMin.Name = "txtMin"
        Me.txtMin.Size = New System.Drawing.Size(102, 20)
        Me.txtMin.TabIndex = 2
        '
        'rbIntervalo
        '
        Me.rbIntervalo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbIntervalo.Location = New System.Drawing.Point(31, 101)
        Me.rbIntervalo.Name = "rbIntervalo"
        Me.rbIntervalo.Size = New System.Drawing.Size(234, 17)
        Me.rbIntervalo.TabIndex = 0
        Me.rbIntervalo.Text = "Processos num certo intervalo"
        '
        'rbTodos
        '
        Me.rbTodos.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbTodos.Location = New System.Drawing.Point(31, 74)
        Me.rbTodos.Name = "rbTodos"
        Me.rbTodos.Size = New System.Drawing.Size(234, 17)
        Me.rbTodos.TabIndex = 0
        Me.rbTodos.Text = "Todos"
        '
        'PreImpressao_EscolheAlunosComIntervalo
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 169)
        Me.Text = "PreImpressao_MesAno"
        GroupBox2.ResumeLayout(False)
        Me.pnlIntervalo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rbIntervalo As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbTodos As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtMax As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtMin As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents pnlIntervalo As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents rbSelecionado As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbTodosTurma As Gizmox.WebGUI.Forms.RadioButton
End Class
