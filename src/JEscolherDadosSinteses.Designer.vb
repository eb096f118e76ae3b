<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosSinteses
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
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.rbt1P = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt2P = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt3P = New Gizmox.WebGUI.Forms.RadioButton()
        Me.chk_UsarDatasDoInicioPercurso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkComAvaliacaoQualit = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMoradaEE = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraOBS_DT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSoComNotas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaturaEE = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraOBS_Docente = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCTPAP = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDificuldades = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEstrategias = New Gizmox.WebGUI.Forms.CheckBox()
        Me.pnlPeriodo = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlSemestre = New Gizmox.WebGUI.Forms.Panel()
        Me.lblMomento = New Gizmox.WebGUI.Forms.Label()
        Me.cmbMomento = New Gizmox.WebGUI.Forms.ComboBox()
        Me.DGSeleccaoAlunoMatriculas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.DGTNumeroOrdem = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DGTNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtSituacao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtImprimir = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.chkAverbamento = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraDominios = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNotasDominios = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAvalGlobal = New Gizmox.WebGUI.Forms.CheckBox()
        Me.pnlPeriodo.SuspendLayout()
        Me.pnlSemestre.SuspendLayout()
        CType(Me.DGSeleccaoAlunoMatriculas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(753, 503)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 27)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'rbt1P
        '
        Me.rbt1P.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt1P.ForeColor = System.Drawing.Color.Blue
        Me.rbt1P.Location = New System.Drawing.Point(42, 8)
        Me.rbt1P.Name = "rbt1P"
        Me.rbt1P.Size = New System.Drawing.Size(47, 17)
        Me.rbt1P.TabIndex = 5
        Me.rbt1P.Text = "1º P"
        Me.ToolTip1.SetToolTip(Me.rbt1P, "1º Periodo")
        '
        'rbt2P
        '
        Me.rbt2P.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt2P.ForeColor = System.Drawing.Color.Blue
        Me.rbt2P.Location = New System.Drawing.Point(101, 8)
        Me.rbt2P.Name = "rbt2P"
        Me.rbt2P.Size = New System.Drawing.Size(48, 17)
        Me.rbt2P.TabIndex = 5
        Me.rbt2P.Text = "2º P"
        Me.ToolTip1.SetToolTip(Me.rbt2P, "2º Periodo")
        '
        'rbt3P
        '
        Me.rbt3P.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt3P.ForeColor = System.Drawing.Color.Blue
        Me.rbt3P.Location = New System.Drawing.Point(165, 8)
        Me.rbt3P.Name = "rbt3P"
        Me.rbt3P.Size = New System.Drawing.Size(49, 17)
        Me.rbt3P.TabIndex = 5
        Me.rbt3P.Text = "3º P"
        Me.ToolTip1.SetToolTip(Me.rbt3P, "3º Periodo")
        '
        'chk_UsarDatasDoInicioPercurso
        '
        Me.chk_UsarDatasDoInicioPercurso.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chk_UsarDatasDoInicioPercurso.CustomTemplate = "TemporarioCheckBox"
        Me.chk_UsarDatasDoInicioPercurso.ForeColor = System.Drawing.Color.Blue
        Me.chk_UsarDatasDoInicioPercurso.Location = New System.Drawing.Point(24, 128)
        Me.chk_UsarDatasDoInicioPercurso.Name = "chk_UsarDatasDoInicioPercurso"
        Me.chk_UsarDatasDoInicioPercurso.Size = New System.Drawing.Size(230, 24)
        Me.chk_UsarDatasDoInicioPercurso.TabIndex = 4
        Me.chk_UsarDatasDoInicioPercurso.Text = "Data início (notas): 1º ano, 1º periodo"
        Me.ToolTip1.SetToolTip(Me.chk_UsarDatasDoInicioPercurso, "Incluir todas as notas desde o início do curso")
        '
        'chkTodasDisciplinas
        '
        Me.chkTodasDisciplinas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodasDisciplinas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasDisciplinas.Location = New System.Drawing.Point(24, 101)
        Me.chkTodasDisciplinas.Name = "chkTodasDisciplinas"
        Me.chkTodasDisciplinas.Size = New System.Drawing.Size(230, 24)
        Me.chkTodasDisciplinas.TabIndex = 4
        Me.chkTodasDisciplinas.Text = "Todas as Disciplinas"
        Me.ToolTip1.SetToolTip(Me.chkTodasDisciplinas, "Imprime todas as disciplinas mesmo as que já não são lecionadas neste ano letivo")
        '
        'chkTodos
        '
        Me.chkTodos.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodos.Location = New System.Drawing.Point(744, 20)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Size = New System.Drawing.Size(20, 20)
        Me.chkTodos.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.chkTodos, "Marcar/Desmarcar aluno(s)")
        '
        'chkComAvaliacaoQualit
        '
        Me.chkComAvaliacaoQualit.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkComAvaliacaoQualit.Checked = True
        Me.chkComAvaliacaoQualit.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkComAvaliacaoQualit.CustomTemplate = "TemporarioCheckBox"
        Me.chkComAvaliacaoQualit.ForeColor = System.Drawing.Color.Blue
        Me.chkComAvaliacaoQualit.Location = New System.Drawing.Point(24, 155)
        Me.chkComAvaliacaoQualit.Name = "chkComAvaliacaoQualit"
        Me.chkComAvaliacaoQualit.Size = New System.Drawing.Size(230, 24)
        Me.chkComAvaliacaoQualit.TabIndex = 4
        Me.chkComAvaliacaoQualit.Text = "Imprimir avaliação qualitativa"
        '
        'chkMoradaEE
        '
        Me.chkMoradaEE.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMoradaEE.CustomTemplate = "TemporarioCheckBox"
        Me.chkMoradaEE.ForeColor = System.Drawing.Color.Blue
        Me.chkMoradaEE.Location = New System.Drawing.Point(24, 373)
        Me.chkMoradaEE.Name = "chkMoradaEE"
        Me.chkMoradaEE.Size = New System.Drawing.Size(230, 24)
        Me.chkMoradaEE.TabIndex = 4
        Me.chkMoradaEE.Text = "Imprimir com morada EE"
        '
        'chkMostraOBS_DT
        '
        Me.chkMostraOBS_DT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraOBS_DT.Checked = True
        Me.chkMostraOBS_DT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMostraOBS_DT.CustomTemplate = "TemporarioCheckBox"
        Me.chkMostraOBS_DT.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraOBS_DT.Location = New System.Drawing.Point(24, 242)
        Me.chkMostraOBS_DT.Name = "chkMostraOBS_DT"
        Me.chkMostraOBS_DT.Size = New System.Drawing.Size(230, 24)
        Me.chkMostraOBS_DT.TabIndex = 4
        Me.chkMostraOBS_DT.Text = "Imprimir observações (DT)"
        '
        'chkSoComNotas
        '
        Me.chkSoComNotas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSoComNotas.Checked = True
        Me.chkSoComNotas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkSoComNotas.CustomTemplate = "TemporarioCheckBox"
        Me.chkSoComNotas.ForeColor = System.Drawing.Color.Blue
        Me.chkSoComNotas.Location = New System.Drawing.Point(24, 72)
        Me.chkSoComNotas.Name = "chkSoComNotas"
        Me.chkSoComNotas.Size = New System.Drawing.Size(230, 24)
        Me.chkSoComNotas.TabIndex = 4
        Me.chkSoComNotas.Text = "Apenas módulos com notas"
        '
        'chkAssinaturaEE
        '
        Me.chkAssinaturaEE.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaturaEE.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaEE.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaEE.Location = New System.Drawing.Point(24, 398)
        Me.chkAssinaturaEE.Name = "chkAssinaturaEE"
        Me.chkAssinaturaEE.Size = New System.Drawing.Size(230, 24)
        Me.chkAssinaturaEE.TabIndex = 4
        Me.chkAssinaturaEE.Text = "Imprimir com assinatura EE"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(24, 423)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(230, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkMostraOBS_Docente
        '
        Me.chkMostraOBS_Docente.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraOBS_Docente.Checked = True
        Me.chkMostraOBS_Docente.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMostraOBS_Docente.CustomTemplate = "TemporarioCheckBox"
        Me.chkMostraOBS_Docente.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraOBS_Docente.Location = New System.Drawing.Point(24, 270)
        Me.chkMostraOBS_Docente.Name = "chkMostraOBS_Docente"
        Me.chkMostraOBS_Docente.Size = New System.Drawing.Size(230, 24)
        Me.chkMostraOBS_Docente.TabIndex = 4
        Me.chkMostraOBS_Docente.Text = "Imprimir observações (docente)"
        '
        'chkFCTPAP
        '
        Me.chkFCTPAP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFCTPAP.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCTPAP.ForeColor = System.Drawing.Color.Blue
        Me.chkFCTPAP.Location = New System.Drawing.Point(24, 449)
        Me.chkFCTPAP.Name = "chkFCTPAP"
        Me.chkFCTPAP.Size = New System.Drawing.Size(230, 24)
        Me.chkFCTPAP.TabIndex = 4
        Me.chkFCTPAP.Text = "Imprimir FCT e PAP"
        '
        'chkDificuldades
        '
        Me.chkDificuldades.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDificuldades.Checked = True
        Me.chkDificuldades.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDificuldades.CustomTemplate = "TemporarioCheckBox"
        Me.chkDificuldades.ForeColor = System.Drawing.Color.Blue
        Me.chkDificuldades.Location = New System.Drawing.Point(24, 183)
        Me.chkDificuldades.Name = "chkDificuldades"
        Me.chkDificuldades.Size = New System.Drawing.Size(230, 24)
        Me.chkDificuldades.TabIndex = 4
        Me.chkDificuldades.Text = "Imprimir Dificuldades Evidenciadas"
        '
        'chkEstrategias
        '
        Me.chkEstrategias.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEstrategias.Checked = True
        Me.chkEstrategias.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkEstrategias.CustomTemplate = "TemporarioCheckBox"
        Me.chkEstrategias.ForeColor = System.Drawing.Color.Blue
        Me.chkEstrategias.Location = New System.Drawing.Point(24, 214)
        Me.chkEstrategias.Name = "chkEstrategias"
        Me.chkEstrategias.Size = New System.Drawing.Size(230, 24)
        Me.chkEstrategias.TabIndex = 4
        Me.chkEstrategias.Text = "Imprimir Estratégias Remediação"
        '
        'pnlPeriodo
        '
        Me.pnlPeriodo.Controls.Add(Me.rbt1P)
        Me.pnlPeriodo.Controls.Add(Me.rbt2P)
        Me.pnlPeriodo.Controls.Add(Me.rbt3P)
        Me.pnlPeriodo.Location = New System.Drawing.Point(0, 23)
        Me.pnlPeriodo.Name = "pnlPeriodo"
        Me.pnlPeriodo.Size = New System.Drawing.Size(260, 31)
        Me.pnlPeriodo.TabIndex = 6
        '
        'pnlSemestre
        '
        Me.pnlSemestre.Controls.Add(Me.lblMomento)
        Me.pnlSemestre.Controls.Add(Me.cmbMomento)
        Me.pnlSemestre.Location = New System.Drawing.Point(0, 7)
        Me.pnlSemestre.Name = "pnlSemestre"
        Me.pnlSemestre.Size = New System.Drawing.Size(261, 59)
        Me.pnlSemestre.TabIndex = 7
        '
        'lblMomento
        '
        Me.lblMomento.AutoSize = True
        Me.lblMomento.Location = New System.Drawing.Point(27, 9)
        Me.lblMomento.Name = "lblMomento"
        Me.lblMomento.Size = New System.Drawing.Size(38, 13)
        Me.lblMomento.TabIndex = 1
        Me.lblMomento.Text = "{0}"
        '
        'cmbMomento
        '
        Me.cmbMomento.AllowDrag = False
        Me.cmbMomento.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbMomento.FormattingEnabled = True
        Me.cmbMomento.Location = New System.Drawing.Point(24, 30)
        Me.cmbMomento.Name = "cmbMomento"
        Me.cmbMomento.Size = New System.Drawing.Size(230, 21)
        Me.cmbMomento.TabIndex = 0
        '
        'DGSeleccaoAlunoMatriculas
        '
        Me.DGSeleccaoAlunoMatriculas.AllowDrag = False
        Me.DGSeleccaoAlunoMatriculas.AllowUserToAddRows = False
        Me.DGSeleccaoAlunoMatriculas.AllowUserToDeleteRows = False
        Me.DGSeleccaoAlunoMatriculas.AllowUserToResizeColumns = False
        Me.DGSeleccaoAlunoMatriculas.AllowUserToResizeRows = False
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGSeleccaoAlunoMatriculas.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGSeleccaoAlunoMatriculas.AutoSizeColumnsMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGSeleccaoAlunoMatriculas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGSeleccaoAlunoMatriculas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGSeleccaoAlunoMatriculas.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle4.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle4.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGSeleccaoAlunoMatriculas.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        Me.DGSeleccaoAlunoMatriculas.ColumnHeadersHeight = 26
        Me.DGSeleccaoAlunoMatriculas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.DGTNumeroOrdem, Me.DGTNome, Me.dgtSituacao, Me.DataGridViewTextBoxColumn5, Me.dgtImprimir})
        Me.DGSeleccaoAlunoMatriculas.CustomTemplate = "TemporarioNovoStyle"
        Me.DGSeleccaoAlunoMatriculas.DisableNavigation = True
        Me.DGSeleccaoAlunoMatriculas.ItemsPerPage = 30
        Me.DGSeleccaoAlunoMatriculas.Location = New System.Drawing.Point(267, 16)
        Me.DGSeleccaoAlunoMatriculas.Name = "DGSeleccaoAlunoMatriculas"
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle5.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGSeleccaoAlunoMatriculas.RowHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGSeleccaoAlunoMatriculas.RowHeadersVisible = False
        Me.DGSeleccaoAlunoMatriculas.RowHeadersWidth = 50
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGSeleccaoAlunoMatriculas.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DGSeleccaoAlunoMatriculas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGSeleccaoAlunoMatriculas.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGSeleccaoAlunoMatriculas.Size = New System.Drawing.Size(513, 479)
        Me.DGSeleccaoAlunoMatriculas.TabIndex = 0
        Me.DGSeleccaoAlunoMatriculas.UseInternalPaging = False
        '
        'DGTNumeroOrdem
        '
        Me.DGTNumeroOrdem.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle7.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGTNumeroOrdem.DefaultCellStyle = DataGridViewCellStyle7
        Me.DGTNumeroOrdem.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.DGTNumeroOrdem.HeaderText = "Nº"
        Me.DGTNumeroOrdem.Name = "DGTNumeroOrdem"
        Me.DGTNumeroOrdem.ReadOnly = True
        Me.DGTNumeroOrdem.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.DGTNumeroOrdem.Width = 48
        '
        'DGTNome
        '
        Me.DGTNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle8.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle8.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 5, 0)
        Me.DGTNome.DefaultCellStyle = DataGridViewCellStyle8
        Me.DGTNome.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.DGTNome.HeaderText = "Nome"
        Me.DGTNome.Name = "DGTNome"
        Me.DGTNome.ReadOnly = True
        Me.DGTNome.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        '
        'dgtSituacao
        '
        Me.dgtSituacao.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle9.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle9.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtSituacao.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgtSituacao.HeaderText = "Sit."
        Me.dgtSituacao.MinimumWidth = 20
        Me.dgtSituacao.Name = "dgtSituacao"
        Me.dgtSituacao.ReadOnly = True
        Me.dgtSituacao.ToolTipText = "Situação do aluno"
        Me.dgtSituacao.Width = 35
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle10.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle10.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle10
        Me.DataGridViewTextBoxColumn5.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.DataGridViewTextBoxColumn5.HeaderText = "Processo"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.DataGridViewTextBoxColumn5.Width = 70
        '
        'dgtImprimir
        '
        Me.dgtImprimir.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle11.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.NullValue = False
        Me.dgtImprimir.DefaultCellStyle = DataGridViewCellStyle11
        Me.dgtImprimir.HeaderText = " "
        Me.dgtImprimir.Name = "dgtImprimir"
        Me.dgtImprimir.ToolTipText = "Marcar/Desmarcar aluno(s)"
        Me.dgtImprimir.Width = 20
        '
        'chkAverbamento
        '
        Me.chkAverbamento.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAverbamento.CustomTemplate = "TemporarioCheckBox"
        Me.chkAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.chkAverbamento.Location = New System.Drawing.Point(24, 476)
        Me.chkAverbamento.Name = "chkAverbamento"
        Me.chkAverbamento.Size = New System.Drawing.Size(230, 24)
        Me.chkAverbamento.TabIndex = 4
        Me.chkAverbamento.Text = "Imprimir averbamento"
        Me.chkAverbamento.Visible = False
        '
        'chkMostraDominios
        '
        Me.chkMostraDominios.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraDominios.Checked = True
        Me.chkMostraDominios.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMostraDominios.CustomTemplate = "TemporarioCheckBox"
        Me.chkMostraDominios.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraDominios.Location = New System.Drawing.Point(24, 296)
        Me.chkMostraDominios.Name = "chkMostraDominios"
        Me.chkMostraDominios.Size = New System.Drawing.Size(230, 24)
        Me.chkMostraDominios.TabIndex = 4
        Me.chkMostraDominios.Text = "Imprimir domínios"
        '
        'chkNotasDominios
        '
        Me.chkNotasDominios.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotasDominios.Checked = True
        Me.chkNotasDominios.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkNotasDominios.CustomTemplate = "TemporarioCheckBox"
        Me.chkNotasDominios.ForeColor = System.Drawing.Color.Blue
        Me.chkNotasDominios.Location = New System.Drawing.Point(42, 322)
        Me.chkNotasDominios.Name = "chkNotasDominios"
        Me.chkNotasDominios.Size = New System.Drawing.Size(212, 23)
        Me.chkNotasDominios.TabIndex = 4
        Me.chkNotasDominios.Text = "Mostrar notas"
        '
        'chkAvalGlobal
        '
        Me.chkAvalGlobal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAvalGlobal.CustomTemplate = "TemporarioCheckBox"
        Me.chkAvalGlobal.ForeColor = System.Drawing.Color.Blue
        Me.chkAvalGlobal.Location = New System.Drawing.Point(24, 348)
        Me.chkAvalGlobal.Name = "chkAvalGlobal"
        Me.chkAvalGlobal.Size = New System.Drawing.Size(230, 24)
        Me.chkAvalGlobal.TabIndex = 4
        Me.chkAvalGlobal.Text = "Incluir avaliação global"
        '
        'JEscolherDadosSinteses
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkAvalGlobal)
        Me.Controls.Add(Me.chkNotasDominios)
        Me.Controls.Add(Me.chkMostraDominios)
        Me.Controls.Add(Me.chkAverbamento)
        Me.Controls.Add(Me.chkTodos)
        Me.Controls.Add(Me.DGSeleccaoAlunoMatriculas)
        Me.Controls.Add(Me.pnlSemestre)
        Me.Controls.Add(Me.pnlPeriodo)
        Me.Controls.Add(Me.chkTodasDisciplinas)
        Me.Controls.Add(Me.chkEstrategias)
        Me.Controls.Add(Me.chkDificuldades)
        Me.Controls.Add(Me.chkFCTPAP)
        Me.Controls.Add(Me.chkMostraOBS_Docente)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chk_UsarDatasDoInicioPercurso)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkAssinaturaEE)
        Me.Controls.Add(Me.chkSoComNotas)
        Me.Controls.Add(Me.chkMostraOBS_DT)
        Me.Controls.Add(Me.chkMoradaEE)
        Me.Controls.Add(Me.chkComAvaliacaoQualit)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(787, 541)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlPeriodo.ResumeLayout(False)
        Me.pnlSemestre.ResumeLayout(False)
        CType(Me.DGSeleccaoAlunoMatriculas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkComAvaliacaoQualit As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMoradaEE As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraOBS_DT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents rbt1P As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbt2P As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbt3P As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents chkSoComNotas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaturaEE As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chk_UsarDatasDoInicioPercurso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraOBS_Docente As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCTPAP As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDificuldades As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEstrategias As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents pnlPeriodo As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlSemestre As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblMomento As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbMomento As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents DGSeleccaoAlunoMatriculas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents DGTNumeroOrdem As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGTNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtImprimir As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtSituacao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAverbamento As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraDominios As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNotasDominios As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAvalGlobal As Gizmox.WebGUI.Forms.CheckBox
End Class
