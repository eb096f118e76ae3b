<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP036
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Criador de Formulários do Windows
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.chkAlunoSeleccionado = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkDisciplinasCurso = New Gizmox.WebGUI.Forms.CheckBox
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(220, 145)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'chkAlunoSeleccionado
        '
        Me.chkAlunoSeleccionado.Checked = True
        Me.chkAlunoSeleccionado.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkAlunoSeleccionado.CustomTemplate = "TemporarioCheckBox"
        Me.chkAlunoSeleccionado.ForeColor = System.Drawing.Color.Blue
        Me.chkAlunoSeleccionado.Location = New System.Drawing.Point(35, 48)
        Me.chkAlunoSeleccionado.Name = "chkAlunoSeleccionado"
        Me.chkAlunoSeleccionado.Size = New System.Drawing.Size(174, 24)
        Me.chkAlunoSeleccionado.TabIndex = 3
        Me.chkAlunoSeleccionado.Text = "Aluno selecionado"
        '
        'chkTodosAlunos
        '
        Me.chkTodosAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodosAlunos.Location = New System.Drawing.Point(35, 78)
        Me.chkTodosAlunos.Name = "chkTodosAlunos"
        Me.chkTodosAlunos.Size = New System.Drawing.Size(174, 24)
        Me.chkTodosAlunos.TabIndex = 3
        Me.chkTodosAlunos.Text = "Todos os alunos"
        '
        'chkDisciplinasCurso
        '
        Me.chkDisciplinasCurso.CustomTemplate = "TemporarioCheckBox"
        Me.chkDisciplinasCurso.ForeColor = System.Drawing.Color.Blue
        Me.chkDisciplinasCurso.Location = New System.Drawing.Point(35, 107)
        Me.chkDisciplinasCurso.Name = "chkDisciplinasCurso"
        Me.chkDisciplinasCurso.Size = New System.Drawing.Size(174, 24)
        Me.chkDisciplinasCurso.TabIndex = 3
        Me.chkDisciplinasCurso.Text = "Todas as disciplinas do curso"
        '
        'JEscolherDadosP036
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkDisciplinasCurso)
        Me.Controls.Add(Me.chkTodosAlunos)
        Me.Controls.Add(Me.chkAlunoSeleccionado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(256, 183)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkAlunoSeleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDisciplinasCurso As Gizmox.WebGUI.Forms.CheckBox

End Class
