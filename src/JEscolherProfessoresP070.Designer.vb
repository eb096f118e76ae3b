<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherProfessoresP070
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.btOk = New Gizmox.WebGUI.Forms.Button()
        Me.CkProfessoresCurso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkProfessoresTurma = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkAssinaturaSeparada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkOrdemTrabalhos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNaoImprimeData = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraTurma = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbIncluirAnexos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CheckBox1 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtDisciplina = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbDisciplina = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.chkNomeReduzido = New Gizmox.WebGUI.Forms.CheckBox()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btOk
        '
        Me.btOk.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btOk.BackColor = System.Drawing.Color.White
        Me.btOk.CustomTemplate = "BtImprime_Style"
        Me.btOk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btOk.ForeColor = System.Drawing.Color.Blue
        Me.btOk.Location = New System.Drawing.Point(565, 279)
        Me.btOk.Name = "btOk"
        Me.btOk.Size = New System.Drawing.Size(24, 26)
        Me.btOk.TabIndex = 0
        Me.btOk.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btOk, "Imprimir")
        '
        'CkProfessoresCurso
        '
        Me.CkProfessoresCurso.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkProfessoresCurso.Checked = True
        Me.CkProfessoresCurso.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkProfessoresCurso.CustomTemplate = "TemporarioCheckBox"
        Me.CkProfessoresCurso.ForeColor = System.Drawing.Color.Blue
        Me.CkProfessoresCurso.Location = New System.Drawing.Point(18, 9)
        Me.CkProfessoresCurso.Name = "CkProfessoresCurso"
        Me.CkProfessoresCurso.Size = New System.Drawing.Size(224, 24)
        Me.CkProfessoresCurso.TabIndex = 3
        Me.CkProfessoresCurso.Text = "Imprimir professores do curso"
        '
        'CkProfessoresTurma
        '
        Me.CkProfessoresTurma.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkProfessoresTurma.CustomTemplate = "TemporarioCheckBox"
        Me.CkProfessoresTurma.ForeColor = System.Drawing.Color.Blue
        Me.CkProfessoresTurma.Location = New System.Drawing.Point(18, 39)
        Me.CkProfessoresTurma.Name = "CkProfessoresTurma"
        Me.CkProfessoresTurma.Size = New System.Drawing.Size(224, 24)
        Me.CkProfessoresTurma.TabIndex = 4
        Me.CkProfessoresTurma.Text = "Imprimir professores da turma"
        '
        'chkAssinaturaSeparada
        '
        Me.chkAssinaturaSeparada.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaturaSeparada.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaSeparada.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaSeparada.Location = New System.Drawing.Point(18, 68)
        Me.chkAssinaturaSeparada.Name = "chkAssinaturaSeparada"
        Me.chkAssinaturaSeparada.Size = New System.Drawing.Size(224, 24)
        Me.chkAssinaturaSeparada.TabIndex = 4
        Me.chkAssinaturaSeparada.Text = "Texto da ata em nova folha"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(18, 95)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(224, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkOrdemTrabalhos
        '
        Me.chkOrdemTrabalhos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOrdemTrabalhos.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemTrabalhos.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemTrabalhos.Location = New System.Drawing.Point(18, 156)
        Me.chkOrdemTrabalhos.Name = "chkOrdemTrabalhos"
        Me.chkOrdemTrabalhos.Size = New System.Drawing.Size(224, 24)
        Me.chkOrdemTrabalhos.TabIndex = 4
        Me.chkOrdemTrabalhos.Text = "Com numeração na ordem de trabalhos"
        '
        'chkNaoImprimeData
        '
        Me.chkNaoImprimeData.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNaoImprimeData.CustomTemplate = "TemporarioCheckBox"
        Me.chkNaoImprimeData.ForeColor = System.Drawing.Color.Blue
        Me.chkNaoImprimeData.Location = New System.Drawing.Point(18, 123)
        Me.chkNaoImprimeData.Name = "chkNaoImprimeData"
        Me.chkNaoImprimeData.Size = New System.Drawing.Size(224, 24)
        Me.chkNaoImprimeData.TabIndex = 4
        Me.chkNaoImprimeData.Text = "Retirar data da impressão"
        '
        'chkMostraTurma
        '
        Me.chkMostraTurma.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraTurma.Checked = True
        Me.chkMostraTurma.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMostraTurma.CustomTemplate = "TemporarioCheckBox"
        Me.chkMostraTurma.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraTurma.Location = New System.Drawing.Point(18, 188)
        Me.chkMostraTurma.Name = "chkMostraTurma"
        Me.chkMostraTurma.Size = New System.Drawing.Size(224, 24)
        Me.chkMostraTurma.TabIndex = 4
        Me.chkMostraTurma.Text = "Com indicação da turma"
        '
        'ckbIncluirAnexos
        '
        Me.ckbIncluirAnexos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbIncluirAnexos.CustomTemplate = "TemporarioCheckBox"
        Me.ckbIncluirAnexos.ForeColor = System.Drawing.Color.Blue
        Me.ckbIncluirAnexos.Location = New System.Drawing.Point(18, 217)
        Me.ckbIncluirAnexos.Name = "ckbIncluirAnexos"
        Me.ckbIncluirAnexos.Size = New System.Drawing.Size(224, 24)
        Me.ckbIncluirAnexos.TabIndex = 4
        Me.ckbIncluirAnexos.Text = "Incluir anexos"
        '
        'CheckBox1
        '
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CheckBox1.CustomTemplate = "TemporarioCheckBox"
        Me.CheckBox1.ForeColor = System.Drawing.Color.Blue
        Me.CheckBox1.Location = New System.Drawing.Point(546, 14)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(20, 20)
        Me.CheckBox1.TabIndex = 3
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtDisciplina, Me.ckbDisciplina})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(263, 9)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(325, 261)
        Me.DG.TabIndex = 5
        Me.DG.UseInternalPaging = False
        '
        'dgtDisciplina
        '
        Me.dgtDisciplina.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtDisciplina.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgtDisciplina.HeaderText = "Disciplina"
        Me.dgtDisciplina.Name = "dgtDisciplina"
        Me.dgtDisciplina.ReadOnly = True
        '
        'ckbDisciplina
        '
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.NullValue = False
        Me.ckbDisciplina.DefaultCellStyle = DataGridViewCellStyle2
        Me.ckbDisciplina.HeaderText = " "
        Me.ckbDisciplina.Name = "ckbDisciplina"
        Me.ckbDisciplina.Width = 30
        '
        'chkNomeReduzido
        '
        Me.chkNomeReduzido.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNomeReduzido.CustomTemplate = "TemporarioCheckBox"
        Me.chkNomeReduzido.ForeColor = System.Drawing.Color.Blue
        Me.chkNomeReduzido.Location = New System.Drawing.Point(18, 246)
        Me.chkNomeReduzido.Name = "chkNomeReduzido"
        Me.chkNomeReduzido.Size = New System.Drawing.Size(224, 24)
        Me.chkNomeReduzido.TabIndex = 3
        Me.chkNomeReduzido.Text = "Nome reduzido dos docentes"
        '
        'JEscolherProfessoresP070
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkNomeReduzido)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.ckbIncluirAnexos)
        Me.Controls.Add(Me.chkMostraTurma)
        Me.Controls.Add(Me.chkNaoImprimeData)
        Me.Controls.Add(Me.chkOrdemTrabalhos)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkAssinaturaSeparada)
        Me.Controls.Add(Me.CkProfessoresTurma)
        Me.Controls.Add(Me.CkProfessoresCurso)
        Me.Controls.Add(Me.DG)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(598, 314)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CkProfessoresCurso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkProfessoresTurma As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkAssinaturaSeparada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents btOk As Gizmox.WebGUI.Forms.Button
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkOrdemTrabalhos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNaoImprimeData As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraTurma As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbIncluirAnexos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CheckBox1 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtDisciplina As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbDisciplina As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn

    Friend WithEvents chkNomeReduzido As Gizmox.WebGUI.Forms.CheckBox
End Class
