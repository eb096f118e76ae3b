Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP013ComDisciplinas
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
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
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Dim CellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim CellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim CellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbApenasDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbDisciplinasModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbRegistoCompleto = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbAnoLectivoCorrente = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbTodosAnosLectivos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkMediaCursoDecLei139 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkLinhasAlternadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkAssinaturaServicosAdministracaoEscolar = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMediaEmPontos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaDT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkObsMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkObservacoes = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkPAP = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemRubrica = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkImprimirPaginacao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaturaDC = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.PAEntreDatas = New Gizmox.WebGUI.Forms.Panel()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.chkEntreDatas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GBDisciplinas = New Gizmox.WebGUI.Forms.GroupBox()
        Me.DGDisciplinas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtUsar = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtDisciplina = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.PAEntreDatas.SuspendLayout()
        Me.GBDisciplinas.SuspendLayout()
        CType(Me.DGDisciplinas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(89, 5)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(12, 15)
        Label1.TabIndex = 5
        Label1.Text = "»"
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(564, 514)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 26)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbApenasDisciplinas
        '
        Me.CkbApenasDisciplinas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbApenasDisciplinas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbApenasDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.CkbApenasDisciplinas.Location = New System.Drawing.Point(10, 21)
        Me.CkbApenasDisciplinas.Name = "CkbApenasDisciplinas"
        Me.CkbApenasDisciplinas.Size = New System.Drawing.Size(267, 27)
        Me.CkbApenasDisciplinas.TabIndex = 3
        Me.CkbApenasDisciplinas.Text = "Apenas disciplinas (só descrição)"
        '
        'CkbDisciplinasModulos
        '
        Me.CkbDisciplinasModulos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbDisciplinasModulos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbDisciplinasModulos.ForeColor = System.Drawing.Color.Blue
        Me.CkbDisciplinasModulos.Location = New System.Drawing.Point(10, 43)
        Me.CkbDisciplinasModulos.Name = "CkbDisciplinasModulos"
        Me.CkbDisciplinasModulos.Size = New System.Drawing.Size(267, 24)
        Me.CkbDisciplinasModulos.TabIndex = 4
        Me.CkbDisciplinasModulos.Text = "Disciplinas/Módulos (só descrição)"
        '
        'CkbRegistoCompleto
        '
        Me.CkbRegistoCompleto.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbRegistoCompleto.CustomTemplate = "TemporarioCheckBox"
        Me.CkbRegistoCompleto.ForeColor = System.Drawing.Color.Blue
        Me.CkbRegistoCompleto.Location = New System.Drawing.Point(10, 61)
        Me.CkbRegistoCompleto.Name = "CkbRegistoCompleto"
        Me.CkbRegistoCompleto.Size = New System.Drawing.Size(267, 27)
        Me.CkbRegistoCompleto.TabIndex = 5
        Me.CkbRegistoCompleto.Text = "Registo completo"
        '
        'CkbAnoLectivoCorrente
        '
        Me.CkbAnoLectivoCorrente.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbAnoLectivoCorrente.CustomTemplate = "TemporarioCheckBox"
        Me.CkbAnoLectivoCorrente.ForeColor = System.Drawing.Color.Blue
        Me.CkbAnoLectivoCorrente.Location = New System.Drawing.Point(11, 18)
        Me.CkbAnoLectivoCorrente.Name = "CkbAnoLectivoCorrente"
        Me.CkbAnoLectivoCorrente.Size = New System.Drawing.Size(264, 16)
        Me.CkbAnoLectivoCorrente.TabIndex = 6
        Me.CkbAnoLectivoCorrente.Text = "Ano letivo corrente"
        '
        'CkbTodosAnosLectivos
        '
        Me.CkbTodosAnosLectivos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbTodosAnosLectivos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodosAnosLectivos.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodosAnosLectivos.Location = New System.Drawing.Point(11, 44)
        Me.CkbTodosAnosLectivos.Name = "CkbTodosAnosLectivos"
        Me.CkbTodosAnosLectivos.Size = New System.Drawing.Size(264, 16)
        Me.CkbTodosAnosLectivos.TabIndex = 7
        Me.CkbTodosAnosLectivos.Text = "Todos os anos letivos"
        '
        'chkMediaCursoDecLei139
        '
        Me.chkMediaCursoDecLei139.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMediaCursoDecLei139.CustomTemplate = "TemporarioCheckBox"
        Me.chkMediaCursoDecLei139.ForeColor = System.Drawing.Color.Blue
        Me.chkMediaCursoDecLei139.Location = New System.Drawing.Point(9, 217)
        Me.chkMediaCursoDecLei139.Name = "chkMediaCursoDecLei139"
        Me.chkMediaCursoDecLei139.Size = New System.Drawing.Size(267, 24)
        Me.chkMediaCursoDecLei139.TabIndex = 5
        Me.chkMediaCursoDecLei139.Text = "Média do curso (DL 139)"
        Me.ToolTip1.SetToolTip(Me.chkMediaCursoDecLei139, "Média do Curso sem a disciplina de Educação Física")
        '
        'chkLinhasAlternadas
        '
        Me.chkLinhasAlternadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLinhasAlternadas.Checked = True
        Me.chkLinhasAlternadas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkLinhasAlternadas.CustomTemplate = "TemporarioCheckBox"
        Me.chkLinhasAlternadas.ForeColor = System.Drawing.Color.Blue
        Me.chkLinhasAlternadas.Location = New System.Drawing.Point(9, 355)
        Me.chkLinhasAlternadas.Name = "chkLinhasAlternadas"
        Me.chkLinhasAlternadas.Size = New System.Drawing.Size(267, 24)
        Me.chkLinhasAlternadas.TabIndex = 5
        Me.chkLinhasAlternadas.Text = "Módulos com cor alternada"
        Me.ToolTip1.SetToolTip(Me.chkLinhasAlternadas, "Linhas da descrição dos módulos com cor alternada entre preto e cinzento")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkAssinaturaServicosAdministracaoEscolar)
        Me.GroupBox1.Controls.Add(Me.chkMediaEmPontos)
        Me.GroupBox1.Controls.Add(Me.chkAssinaDT)
        Me.GroupBox1.Controls.Add(Me.chkObsMatricula)
        Me.GroupBox1.Controls.Add(Me.chkLinhasAlternadas)
        Me.GroupBox1.Controls.Add(Me.chkObservacoes)
        Me.GroupBox1.Controls.Add(Me.chkPAP)
        Me.GroupBox1.Controls.Add(Me.chkFCT)
        Me.GroupBox1.Controls.Add(Me.chkTodosAlunos)
        Me.GroupBox1.Controls.Add(Me.chkMediaCursoDecLei139)
        Me.GroupBox1.Controls.Add(Me.chkSemRubrica)
        Me.GroupBox1.Controls.Add(Me.chkImprimirPaginacao)
        Me.GroupBox1.Controls.Add(Me.chkWord)
        Me.GroupBox1.Controls.Add(Me.chkAssinaturaDC)
        Me.GroupBox1.Controls.Add(Me.CkbApenasDisciplinas)
        Me.GroupBox1.Controls.Add(Me.CkbDisciplinasModulos)
        Me.GroupBox1.Controls.Add(Me.CkbRegistoCompleto)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(22, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(284, 412)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Tipo de Impressão "
        '
        'chkAssinaturaServicosAdministracaoEscolar
        '
        Me.chkAssinaturaServicosAdministracaoEscolar.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaturaServicosAdministracaoEscolar.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaServicosAdministracaoEscolar.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaServicosAdministracaoEscolar.Location = New System.Drawing.Point(9, 150)
        Me.chkAssinaturaServicosAdministracaoEscolar.Name = "chkAssinaturaServicosAdministracaoEscolar"
        Me.chkAssinaturaServicosAdministracaoEscolar.Size = New System.Drawing.Size(267, 24)
        Me.chkAssinaturaServicosAdministracaoEscolar.TabIndex = 5
        Me.chkAssinaturaServicosAdministracaoEscolar.Text = "Assinatura dos Serviços de Administração Escolar"
        '
        'chkMediaEmPontos
        '
        Me.chkMediaEmPontos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMediaEmPontos.CustomTemplate = "TemporarioCheckBox"
        Me.chkMediaEmPontos.ForeColor = System.Drawing.Color.Blue
        Me.chkMediaEmPontos.Location = New System.Drawing.Point(8, 378)
        Me.chkMediaEmPontos.Name = "chkMediaEmPontos"
        Me.chkMediaEmPontos.Size = New System.Drawing.Size(267, 24)
        Me.chkMediaEmPontos.TabIndex = 5
        Me.chkMediaEmPontos.Text = "Mostrar também média final em pontos"
        '
        'chkAssinaDT
        '
        Me.chkAssinaDT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaDT.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaDT.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaDT.Location = New System.Drawing.Point(9, 126)
        Me.chkAssinaDT.Name = "chkAssinaDT"
        Me.chkAssinaDT.Size = New System.Drawing.Size(267, 24)
        Me.chkAssinaDT.TabIndex = 5
        Me.chkAssinaDT.Text = "Assinatura do D. Turma (nas disciplinas)"
        '
        'chkObsMatricula
        '
        Me.chkObsMatricula.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkObsMatricula.CustomTemplate = "TemporarioCheckBox"
        Me.chkObsMatricula.ForeColor = System.Drawing.Color.Blue
        Me.chkObsMatricula.Location = New System.Drawing.Point(10, 311)
        Me.chkObsMatricula.Name = "chkObsMatricula"
        Me.chkObsMatricula.Size = New System.Drawing.Size(265, 24)
        Me.chkObsMatricula.TabIndex = 4
        Me.chkObsMatricula.Text = "Imprimir secção Observações (das matriculas)"
        '
        'chkObservacoes
        '
        Me.chkObservacoes.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkObservacoes.Checked = True
        Me.chkObservacoes.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkObservacoes.CustomTemplate = "TemporarioCheckBox"
        Me.chkObservacoes.ForeColor = System.Drawing.Color.Blue
        Me.chkObservacoes.Location = New System.Drawing.Point(9, 288)
        Me.chkObservacoes.Name = "chkObservacoes"
        Me.chkObservacoes.Size = New System.Drawing.Size(267, 24)
        Me.chkObservacoes.TabIndex = 5
        Me.chkObservacoes.Text = "Imprimir secção Observações (vazia)"
        '
        'chkPAP
        '
        Me.chkPAP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPAP.Checked = True
        Me.chkPAP.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkPAP.CustomTemplate = "TemporarioCheckBox"
        Me.chkPAP.ForeColor = System.Drawing.Color.Blue
        Me.chkPAP.Location = New System.Drawing.Point(9, 264)
        Me.chkPAP.Name = "chkPAP"
        Me.chkPAP.Size = New System.Drawing.Size(267, 24)
        Me.chkPAP.TabIndex = 5
        Me.chkPAP.Text = "Imprimir secção PAP"
        '
        'chkFCT
        '
        Me.chkFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFCT.Checked = True
        Me.chkFCT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(9, 241)
        Me.chkFCT.Name = "chkFCT"
        Me.chkFCT.Size = New System.Drawing.Size(267, 24)
        Me.chkFCT.TabIndex = 5
        Me.chkFCT.Text = "Imprimir secção FCT (Final)"
        '
        'chkTodosAlunos
        '
        Me.chkTodosAlunos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodosAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodosAlunos.Location = New System.Drawing.Point(9, 332)
        Me.chkTodosAlunos.Name = "chkTodosAlunos"
        Me.chkTodosAlunos.Size = New System.Drawing.Size(267, 24)
        Me.chkTodosAlunos.TabIndex = 5
        Me.chkTodosAlunos.Text = "Todos os Alunos"
        '
        'chkSemRubrica
        '
        Me.chkSemRubrica.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSemRubrica.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemRubrica.ForeColor = System.Drawing.Color.Blue
        Me.chkSemRubrica.Location = New System.Drawing.Point(10, 84)
        Me.chkSemRubrica.Name = "chkSemRubrica"
        Me.chkSemRubrica.Size = New System.Drawing.Size(267, 24)
        Me.chkSemRubrica.TabIndex = 5
        Me.chkSemRubrica.Text = "Sem coluna ""Rubrica"""
        '
        'chkImprimirPaginacao
        '
        Me.chkImprimirPaginacao.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkImprimirPaginacao.Checked = True
        Me.chkImprimirPaginacao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkImprimirPaginacao.CustomTemplate = "TemporarioCheckBox"
        Me.chkImprimirPaginacao.ForeColor = System.Drawing.Color.Blue
        Me.chkImprimirPaginacao.Location = New System.Drawing.Point(9, 195)
        Me.chkImprimirPaginacao.Name = "chkImprimirPaginacao"
        Me.chkImprimirPaginacao.Size = New System.Drawing.Size(267, 24)
        Me.chkImprimirPaginacao.TabIndex = 5
        Me.chkImprimirPaginacao.Text = "Imprimir nº da página"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(9, 174)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(267, 24)
        Me.chkWord.TabIndex = 5
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkAssinaturaDC
        '
        Me.chkAssinaturaDC.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaturaDC.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaDC.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaDC.Location = New System.Drawing.Point(10, 105)
        Me.chkAssinaturaDC.Name = "chkAssinaturaDC"
        Me.chkAssinaturaDC.Size = New System.Drawing.Size(267, 24)
        Me.chkAssinaturaDC.TabIndex = 5
        Me.chkAssinaturaDC.Text = "Assinatura do D. Curso"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PAEntreDatas)
        Me.GroupBox2.Controls.Add(Me.chkEntreDatas)
        Me.GroupBox2.Controls.Add(Me.CkbAnoLectivoCorrente)
        Me.GroupBox2.Controls.Add(Me.CkbTodosAnosLectivos)
        Me.GroupBox2.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(22, 421)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(284, 119)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = " Periodo "
        Me.GroupBox2.Visible = False
        '
        'PAEntreDatas
        '
        Me.PAEntreDatas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Inset
        Me.PAEntreDatas.Controls.Add(Label1)
        Me.PAEntreDatas.Controls.Add(Me.DTPDataFim)
        Me.PAEntreDatas.Controls.Add(Me.DTPDataInicio)
        Me.PAEntreDatas.Location = New System.Drawing.Point(72, 88)
        Me.PAEntreDatas.Name = "PAEntreDatas"
        Me.PAEntreDatas.Size = New System.Drawing.Size(192, 24)
        Me.PAEntreDatas.TabIndex = 8
        Me.PAEntreDatas.Visible = False
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(103, 3)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(84, 20)
        Me.DTPDataFim.TabIndex = 4
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(2, 3)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(85, 20)
        Me.DTPDataInicio.TabIndex = 3
        '
        'chkEntreDatas
        '
        Me.chkEntreDatas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEntreDatas.CustomTemplate = "TemporarioCheckBox"
        Me.chkEntreDatas.ForeColor = System.Drawing.Color.Blue
        Me.chkEntreDatas.Location = New System.Drawing.Point(11, 67)
        Me.chkEntreDatas.Name = "chkEntreDatas"
        Me.chkEntreDatas.Size = New System.Drawing.Size(264, 16)
        Me.chkEntreDatas.TabIndex = 7
        Me.chkEntreDatas.Text = "Entre datas"
        '
        'GBDisciplinas
        '
        Me.GBDisciplinas.Controls.Add(Me.DGDisciplinas)
        Me.GBDisciplinas.CustomTemplate = "TemporarioTitulo"
        Me.GBDisciplinas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GBDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.GBDisciplinas.Location = New System.Drawing.Point(309, 9)
        Me.GBDisciplinas.Name = "GBDisciplinas"
        Me.GBDisciplinas.Size = New System.Drawing.Size(283, 494)
        Me.GBDisciplinas.TabIndex = 8
        Me.GBDisciplinas.TabStop = False
        Me.GBDisciplinas.Text = " Disciplinas "
        '
        'DGDisciplinas
        '
        Me.DGDisciplinas.AllowDrag = False
        Me.DGDisciplinas.AllowUserToAddRows = False
        Me.DGDisciplinas.AllowUserToDeleteRows = False
        Me.DGDisciplinas.AllowUserToResizeColumns = False
        Me.DGDisciplinas.AllowUserToResizeRows = False
        CellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplinas.AlternatingRowsDefaultCellStyle = CellStyle1
        Me.DGDisciplinas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGDisciplinas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dashed
        Me.DGDisciplinas.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        CellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        CellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        CellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGDisciplinas.ColumnHeadersDefaultCellStyle = CellStyle2
        Me.DGDisciplinas.ColumnHeadersHeight = 26
        Me.DGDisciplinas.ColumnHeadersVisible = False
        Me.DGDisciplinas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtUsar, Me.dgtDisciplina})
        Me.DGDisciplinas.CustomTemplate = "TemporarioNovoStyle"
        Me.DGDisciplinas.DisableNavigation = True
        Me.DGDisciplinas.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.DGDisciplinas.ItemsPerPage = 30
        Me.DGDisciplinas.Location = New System.Drawing.Point(3, 17)
        Me.DGDisciplinas.Name = "DGDisciplinas"
        CellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        CellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        CellStyle3.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGDisciplinas.RowHeadersDefaultCellStyle = CellStyle3
        Me.DGDisciplinas.RowHeadersVisible = False
        Me.DGDisciplinas.RowHeadersWidth = 50
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplinas.RowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGDisciplinas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplinas.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGDisciplinas.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DGDisciplinas.Size = New System.Drawing.Size(277, 474)
        Me.DGDisciplinas.TabIndex = 0
        Me.DGDisciplinas.UseInternalPaging = False
        '
        'dgtUsar
        '
        Me.dgtUsar.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.NullValue = False
        Me.dgtUsar.DefaultCellStyle = DataGridViewCellStyle2
        Me.dgtUsar.Name = "dgtUsar"
        Me.dgtUsar.Width = 20
        '
        'dgtDisciplina
        '
        Me.dgtDisciplina.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle3.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 5, 0)
        Me.dgtDisciplina.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgtDisciplina.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtDisciplina.HeaderText = "Nome"
        Me.dgtDisciplina.Name = "dgtDisciplina"
        Me.dgtDisciplina.ReadOnly = True
        Me.dgtDisciplina.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtDisciplina.Width = 260
        '
        'JEscolherDadosP013ComDisciplinas
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.GBDisciplinas)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(598, 549)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.PAEntreDatas.ResumeLayout(False)
        Me.GBDisciplinas.ResumeLayout(False)
        CType(Me.DGDisciplinas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbApenasDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbDisciplinasModulos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbRegistoCompleto As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbAnoLectivoCorrente As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodosAnosLectivos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents PAEntreDatas As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents chkEntreDatas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents GBDisciplinas As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents DGDisciplinas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtUsar As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtDisciplina As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkAssinaturaDC As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkImprimirPaginacao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemRubrica As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMediaCursoDecLei139 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkObservacoes As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkPAP As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkLinhasAlternadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkObsMatricula As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMediaEmPontos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaDT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaturaServicosAdministracaoEscolar As Gizmox.WebGUI.Forms.CheckBox
End Class
