<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherModulos_PorTurma
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lbTurma = New Gizmox.WebGUI.Forms.Label()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkTodasOsModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkDisciplinaSeleccionada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkProfessor = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkImprimeDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cmbTurma = New Gizmox.WebGUI.Forms.ComboBox()
        Me.CkSoPositivas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckTodasNotas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraLivroFolha = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'lbTurma
        '
        Me.lbTurma.CustomTemplate = "TemporarioLegendasLeft"
        Me.lbTurma.ForeColor = System.Drawing.Color.Blue
        Me.lbTurma.Location = New System.Drawing.Point(42, 26)
        Me.lbTurma.Name = "lbTurma"
        Me.lbTurma.Size = New System.Drawing.Size(43, 23)
        Me.lbTurma.TabIndex = 5
        Me.lbTurma.Text = "Turma"
        Me.lbTurma.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(237, 308)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkTodasOsModulos
        '
        Me.CkTodasOsModulos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkTodasOsModulos.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkTodasOsModulos.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasOsModulos.Location = New System.Drawing.Point(38, 57)
        Me.CkTodasOsModulos.Name = "CkTodasOsModulos"
        Me.CkTodasOsModulos.Size = New System.Drawing.Size(178, 24)
        Me.CkTodasOsModulos.TabIndex = 3
        Me.CkTodasOsModulos.Text = "Todos os módulos"
        '
        'CkDisciplinaSeleccionada
        '
        Me.CkDisciplinaSeleccionada.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkDisciplinaSeleccionada.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkDisciplinaSeleccionada.ForeColor = System.Drawing.Color.Blue
        Me.CkDisciplinaSeleccionada.Location = New System.Drawing.Point(38, 87)
        Me.CkDisciplinaSeleccionada.Name = "CkDisciplinaSeleccionada"
        Me.CkDisciplinaSeleccionada.Size = New System.Drawing.Size(178, 24)
        Me.CkDisciplinaSeleccionada.TabIndex = 4
        Me.CkDisciplinaSeleccionada.Text = "Módulo selecionado"
        '
        'chkProfessor
        '
        Me.chkProfessor.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkProfessor.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkProfessor.ForeColor = System.Drawing.Color.Blue
        Me.chkProfessor.Location = New System.Drawing.Point(38, 200)
        Me.chkProfessor.Name = "chkProfessor"
        Me.chkProfessor.Size = New System.Drawing.Size(178, 24)
        Me.chkProfessor.TabIndex = 3
        Me.chkProfessor.Text = "Professor da Prova"
        Me.ToolTip1.SetToolTip(Me.chkProfessor, "Imprime o Nome do Professor que realizou a Prova de Recuperação")
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(38, 225)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(178, 24)
        Me.chkWord.TabIndex = 3
        Me.chkWord.Text = "Imprimir em Word"
        Me.ToolTip1.SetToolTip(Me.chkWord, "Imprimir em Word")
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(38, 250)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(178, 24)
        Me.chkExcel.TabIndex = 3
        Me.chkExcel.Text = "Imprimir em Excel"
        Me.ToolTip1.SetToolTip(Me.chkExcel, "Imprimir em Excel")
        '
        'chkImprimeDataImpressao
        '
        Me.chkImprimeDataImpressao.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkImprimeDataImpressao.Checked = True
        Me.chkImprimeDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkImprimeDataImpressao.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkImprimeDataImpressao.ForeColor = System.Drawing.Color.Blue
        Me.chkImprimeDataImpressao.Location = New System.Drawing.Point(38, 275)
        Me.chkImprimeDataImpressao.Name = "chkImprimeDataImpressao"
        Me.chkImprimeDataImpressao.Size = New System.Drawing.Size(178, 24)
        Me.chkImprimeDataImpressao.TabIndex = 3
        Me.chkImprimeDataImpressao.Text = "Mostrar data da impressão"
        Me.ToolTip1.SetToolTip(Me.chkImprimeDataImpressao, "Mostrar data da impressão")
        Me.chkImprimeDataImpressao.Visible = False
        '
        'cmbTurma
        '
        Me.cmbTurma.BackColor = System.Drawing.Color.White
        Me.cmbTurma.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbTurma.CustomTemplate = "TemporarioComboBox"
        Me.cmbTurma.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbTurma.ForeColor = System.Drawing.Color.DimGray
        Me.cmbTurma.Location = New System.Drawing.Point(95, 27)
        Me.cmbTurma.Name = "cmbTurma"
        Me.cmbTurma.Size = New System.Drawing.Size(121, 21)
        Me.cmbTurma.TabIndex = 6
        '
        'CkSoPositivas
        '
        Me.CkSoPositivas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkSoPositivas.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkSoPositivas.ForeColor = System.Drawing.Color.Blue
        Me.CkSoPositivas.Location = New System.Drawing.Point(38, 117)
        Me.CkSoPositivas.Name = "CkSoPositivas"
        Me.CkSoPositivas.Size = New System.Drawing.Size(178, 24)
        Me.CkSoPositivas.TabIndex = 3
        Me.CkSoPositivas.Text = "Só notas positivas"
        '
        'ckTodasNotas
        '
        Me.ckTodasNotas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckTodasNotas.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.ckTodasNotas.ForeColor = System.Drawing.Color.Blue
        Me.ckTodasNotas.Location = New System.Drawing.Point(38, 146)
        Me.ckTodasNotas.Name = "ckTodasNotas"
        Me.ckTodasNotas.Size = New System.Drawing.Size(178, 24)
        Me.ckTodasNotas.TabIndex = 3
        Me.ckTodasNotas.Text = "Todos os resultados"
        '
        'chkMostraLivroFolha
        '
        Me.chkMostraLivroFolha.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraLivroFolha.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkMostraLivroFolha.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraLivroFolha.Location = New System.Drawing.Point(38, 174)
        Me.chkMostraLivroFolha.Name = "chkMostraLivroFolha"
        Me.chkMostraLivroFolha.Size = New System.Drawing.Size(178, 24)
        Me.chkMostraLivroFolha.TabIndex = 3
        Me.chkMostraLivroFolha.Text = "Mostrar Livro/Folha Termos"
        '
        'JEscolherModulos_PorTurma
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkImprimeDataImpressao)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkProfessor)
        Me.Controls.Add(Me.chkMostraLivroFolha)
        Me.Controls.Add(Me.ckTodasNotas)
        Me.Controls.Add(Me.CkSoPositivas)
        Me.Controls.Add(Me.cmbTurma)
        Me.Controls.Add(Me.lbTurma)
        Me.Controls.Add(Me.CkDisciplinaSeleccionada)
        Me.Controls.Add(Me.CkTodasOsModulos)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 335)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkTodasOsModulos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkDisciplinaSeleccionada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents cmbTurma As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents lbTurma As Gizmox.WebGUI.Forms.Label
    Friend WithEvents CkSoPositivas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckTodasNotas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraLivroFolha As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkProfessor As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkImprimeDataImpressao As Gizmox.WebGUI.Forms.CheckBox
End Class
