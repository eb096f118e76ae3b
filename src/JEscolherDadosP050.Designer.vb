<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP050
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Criador de Formulário Windows
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento que se segue é exigido pelo Windows Form Designer
    'Para modificar, utilize o Windows Form Designer. 
    'não o modifique com o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle13 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle14 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.CkbPDF = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkNaoImprimeData = New Gizmox.WebGUI.Forms.CheckBox
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkOrdemTrabalhos = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkNovaFolha = New Gizmox.WebGUI.Forms.CheckBox
        Me.ckbIncluirAnexos = New Gizmox.WebGUI.Forms.CheckBox
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView
        Me.dgtDisciplina = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.ckbDisciplina = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
        Me.CheckBox1 = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkNomeReduzido = New Gizmox.WebGUI.Forms.CheckBox
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(571, 246)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(24, 26)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbPDF
        '
        Me.CkbPDF.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbPDF.Checked = True
        Me.CkbPDF.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbPDF.CustomTemplate = "TemporarioCheckBox"
        Me.CkbPDF.ForeColor = System.Drawing.Color.Blue
        Me.CkbPDF.Location = New System.Drawing.Point(21, 9)
        Me.CkbPDF.Name = "CkbPDF"
        Me.CkbPDF.Size = New System.Drawing.Size(224, 24)
        Me.CkbPDF.TabIndex = 3
        Me.CkbPDF.Text = "Formato pdf"
        '
        'chkNaoImprimeData
        '
        Me.chkNaoImprimeData.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNaoImprimeData.CustomTemplate = "TemporarioCheckBox"
        Me.chkNaoImprimeData.ForeColor = System.Drawing.Color.Blue
        Me.chkNaoImprimeData.Location = New System.Drawing.Point(21, 110)
        Me.chkNaoImprimeData.Name = "chkNaoImprimeData"
        Me.chkNaoImprimeData.Size = New System.Drawing.Size(224, 24)
        Me.chkNaoImprimeData.TabIndex = 4
        Me.chkNaoImprimeData.Text = "Retirar data da impressão"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(21, 43)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(224, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'chkOrdemTrabalhos
        '
        Me.chkOrdemTrabalhos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOrdemTrabalhos.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemTrabalhos.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemTrabalhos.Location = New System.Drawing.Point(21, 143)
        Me.chkOrdemTrabalhos.Name = "chkOrdemTrabalhos"
        Me.chkOrdemTrabalhos.Size = New System.Drawing.Size(224, 24)
        Me.chkOrdemTrabalhos.TabIndex = 4
        Me.chkOrdemTrabalhos.Text = "Com numeração na ordem de trabalhos"
        '
        'chkNovaFolha
        '
        Me.chkNovaFolha.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNovaFolha.CustomTemplate = "TemporarioCheckBox"
        Me.chkNovaFolha.ForeColor = System.Drawing.Color.Blue
        Me.chkNovaFolha.Location = New System.Drawing.Point(20, 77)
        Me.chkNovaFolha.Name = "chkNovaFolha"
        Me.chkNovaFolha.Size = New System.Drawing.Size(224, 24)
        Me.chkNovaFolha.TabIndex = 4
        Me.chkNovaFolha.Text = "Texto da ata em nova folha"
        '
        'ckbIncluirAnexos
        '
        Me.ckbIncluirAnexos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbIncluirAnexos.CustomTemplate = "TemporarioCheckBox"
        Me.ckbIncluirAnexos.ForeColor = System.Drawing.Color.Blue
        Me.ckbIncluirAnexos.Location = New System.Drawing.Point(21, 175)
        Me.ckbIncluirAnexos.Name = "ckbIncluirAnexos"
        Me.ckbIncluirAnexos.Size = New System.Drawing.Size(224, 24)
        Me.ckbIncluirAnexos.TabIndex = 3
        Me.ckbIncluirAnexos.Text = "Incluir anexos"
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtDisciplina, Me.ckbDisciplina})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(270, 9)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(325, 222)
        Me.DG.TabIndex = 5
        Me.DG.UseInternalPaging = False
        '
        'dgtDisciplina
        '
        Me.dgtDisciplina.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtDisciplina.DefaultCellStyle = DataGridViewCellStyle13
        Me.dgtDisciplina.HeaderText = "Disciplina"
        Me.dgtDisciplina.Name = "dgtDisciplina"
        Me.dgtDisciplina.ReadOnly = True
        '
        'ckbDisciplina
        '
        DataGridViewCellStyle14.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle14.NullValue = False
        Me.ckbDisciplina.DefaultCellStyle = DataGridViewCellStyle14
        Me.ckbDisciplina.HeaderText = " "
        Me.ckbDisciplina.Name = "ckbDisciplina"
        Me.ckbDisciplina.Width = 30
        '
        'CheckBox1
        '
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CheckBox1.CustomTemplate = "TemporarioCheckBox"
        Me.CheckBox1.ForeColor = System.Drawing.Color.Blue
        Me.CheckBox1.Location = New System.Drawing.Point(551, 14)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(20, 20)
        Me.CheckBox1.TabIndex = 3
        '
        'chkNomeReduzido
        '
        Me.chkNomeReduzido.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNomeReduzido.CustomTemplate = "TemporarioCheckBox"
        Me.chkNomeReduzido.ForeColor = System.Drawing.Color.Blue
        Me.chkNomeReduzido.Location = New System.Drawing.Point(20, 207)
        Me.chkNomeReduzido.Name = "chkNomeReduzido"
        Me.chkNomeReduzido.Size = New System.Drawing.Size(224, 24)
        Me.chkNomeReduzido.TabIndex = 3
        Me.chkNomeReduzido.Text = "Nome reduzido dos docentes"
        '
        'JEscolherDadosP050
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkNomeReduzido)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.ckbIncluirAnexos)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkNovaFolha)
        Me.Controls.Add(Me.chkOrdemTrabalhos)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkNaoImprimeData)
        Me.Controls.Add(Me.CkbPDF)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(609, 284)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbPDF As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNaoImprimeData As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkOrdemTrabalhos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNovaFolha As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbIncluirAnexos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtDisciplina As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbDisciplina As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents CheckBox1 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNomeReduzido As Gizmox.WebGUI.Forms.CheckBox
End Class
