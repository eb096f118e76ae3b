<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherAluno_Todos_SeleccionadoProfissional
	Inherits InovarMais.Core.Web.FormBase 
    
    'Form overrides dispose to clean up the component list.
    <DebuggerNonUserCode()> _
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
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbAlunoSeleccionado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaturaServicosAdministracaoEscolar = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNomeReduzido = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(278, 186)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        Me.BtImprimir.Visible = False
        '
        'CkbAlunoSeleccionado
        '
        Me.CkbAlunoSeleccionado.CustomTemplate = "TemporarioCheckBox"
        Me.CkbAlunoSeleccionado.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbAlunoSeleccionado.ForeColor = System.Drawing.Color.Blue
        Me.CkbAlunoSeleccionado.Location = New System.Drawing.Point(51, 15)
        Me.CkbAlunoSeleccionado.Name = "CkbAlunoSeleccionado"
        Me.CkbAlunoSeleccionado.Size = New System.Drawing.Size(149, 24)
        Me.CkbAlunoSeleccionado.TabIndex = 3
        Me.CkbAlunoSeleccionado.Text = "Aluno selecionado"
        '
        'CkbTodosAlunos
        '
        Me.CkbTodosAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodosAlunos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodosAlunos.Location = New System.Drawing.Point(51, 44)
        Me.CkbTodosAlunos.Name = "CkbTodosAlunos"
        Me.CkbTodosAlunos.Size = New System.Drawing.Size(147, 24)
        Me.CkbTodosAlunos.TabIndex = 4
        Me.CkbTodosAlunos.Text = "Todos os alunos"
        '
        'chkWord
        '
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(51, 101)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(147, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        Me.chkWord.Visible = False
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(51, 126)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(147, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em Excel"
        Me.chkExcel.Visible = False
        '
        'chkAssinaturaServicosAdministracaoEscolar
        '
        Me.chkAssinaturaServicosAdministracaoEscolar.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaServicosAdministracaoEscolar.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaServicosAdministracaoEscolar.Location = New System.Drawing.Point(51, 73)
        Me.chkAssinaturaServicosAdministracaoEscolar.Name = "chkAssinaturaServicosAdministracaoEscolar"
        Me.chkAssinaturaServicosAdministracaoEscolar.Size = New System.Drawing.Size(265, 24)
        Me.chkAssinaturaServicosAdministracaoEscolar.TabIndex = 5
        Me.chkAssinaturaServicosAdministracaoEscolar.Text = "Assinatura dos Serviços de Administração Escolar"
        Me.chkAssinaturaServicosAdministracaoEscolar.Visible = False
        '
        'chkNomeReduzido
        '
        Me.chkNomeReduzido.CustomTemplate = "TemporarioCheckBox"
        Me.chkNomeReduzido.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNomeReduzido.ForeColor = System.Drawing.Color.Blue
        Me.chkNomeReduzido.Location = New System.Drawing.Point(51, 151)
        Me.chkNomeReduzido.Name = "chkNomeReduzido"
        Me.chkNomeReduzido.Size = New System.Drawing.Size(210, 24)
        Me.chkNomeReduzido.TabIndex = 4
        Me.chkNomeReduzido.Text = "Nome reduzido dos docentes"
        Me.chkNomeReduzido.Visible = False
        '
        'JEscolherAluno_Todos_SeleccionadoProfissional
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkNomeReduzido)
        Me.Controls.Add(Me.chkAssinaturaServicosAdministracaoEscolar)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbTodosAlunos)
        Me.Controls.Add(Me.CkbAlunoSeleccionado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(318, 224)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbAlunoSeleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaturaServicosAdministracaoEscolar As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNomeReduzido As Gizmox.WebGUI.Forms.CheckBox
End Class
