<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JEscolhaNotasDisciplinasS12
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the Component List.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        GroupBox5 = New Gizmox.WebGUI.Forms.GroupBox()
        rbtnMostrarEnquadramento_Sim = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnMostrarEnquadramento_Nao = New Gizmox.WebGUI.Forms.RadioButton()
        gbTitulo = New Gizmox.WebGUI.Forms.GroupBox()
        rbtnMostrarConsentimentos_Sim = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnMostrarConsentimentos_Nao = New Gizmox.WebGUI.Forms.RadioButton()
        GroupBox4 = New Gizmox.WebGUI.Forms.GroupBox()
        Label1 = New Gizmox.WebGUI.Forms.Label()
        txtComent = New Gizmox.WebGUI.Forms.TextBox()
        Label2 = New Gizmox.WebGUI.Forms.Label()
        txtTextoRodape = New Gizmox.WebGUI.Forms.TextBox()
        txtTituloObs = New Gizmox.WebGUI.Forms.TextBox()
        Label3 = New Gizmox.WebGUI.Forms.Label()
        ckbEnsinoArticulado = New Gizmox.WebGUI.Forms.CheckBox()
        GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        rbtBoletim = New Gizmox.WebGUI.Forms.RadioButton()
        rbtRenovacao = New Gizmox.WebGUI.Forms.RadioButton()
        PreImpressao_AutorizacaoSaida2 = New EnsinoBasico.PreImpressao_AutorizacaoSaida()
        ckbNotas = New Gizmox.WebGUI.Forms.CheckBox()
        ckbMostraTranferencia = New Gizmox.WebGUI.Forms.CheckBox()
        ckbDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        ckbDiscMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        ckbEMR = New Gizmox.WebGUI.Forms.CheckBox()
        ckbAnoTurma = New Gizmox.WebGUI.Forms.CheckBox()
        GroupBox3 = New Gizmox.WebGUI.Forms.GroupBox()
        RadioButton1 = New Gizmox.WebGUI.Forms.RadioButton()
        rbtWord = New Gizmox.WebGUI.Forms.RadioButton()
        Panel2 = New Gizmox.WebGUI.Forms.Panel()
        btImprimir = New Gizmox.WebGUI.Forms.Button()
        ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        rbtnLegendaFolhaSeparada_Sim = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnLegendaFolhaSeparada_Nao = New Gizmox.WebGUI.Forms.RadioButton()
        GroupBox6 = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim Panel3 As Gizmox.WebGUI.Forms.Panel = New Gizmox.WebGUI.Forms.Panel()
        GroupBox2.SuspendLayout()
        Panel3.SuspendLayout()
        GroupBox5.SuspendLayout()
        gbTitulo.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox3.SuspendLayout()
        Panel2.SuspendLayout()
        GroupBox6.SuspendLayout()
        SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(rbtnNao)
        GroupBox2.Controls.Add(rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(16, 60)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(318, 46)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Todos os alunos"
        '
        'rbtnNao
        '
        rbtnNao.Checked = True
        rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnNao.ForeColor = System.Drawing.Color.Blue
        rbtnNao.Location = New System.Drawing.Point(159, 14)
        rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnNao.Name = "rbtnNao"
        rbtnNao.Size = New System.Drawing.Size(57, 24)
        rbtnNao.TabIndex = 3
        rbtnNao.Tag = "2"
        rbtnNao.Text = "Não"
        '
        'rbtnSim
        '
        rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnSim.ForeColor = System.Drawing.Color.Blue
        rbtnSim.Location = New System.Drawing.Point(83, 14)
        rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnSim.Name = "rbtnSim"
        rbtnSim.Size = New System.Drawing.Size(62, 24)
        rbtnSim.TabIndex = 2
        rbtnSim.Tag = "1"
        rbtnSim.Text = "Sim"
        '
        'Panel3
        '
        Panel3.AutoScroll = True
        Panel3.Controls.Add(GroupBox6)
        Panel3.Controls.Add(GroupBox5)
        Panel3.Controls.Add(gbTitulo)
        Panel3.Controls.Add(GroupBox4)
        Panel3.Controls.Add(ckbEnsinoArticulado)
        Panel3.Controls.Add(GroupBox1)
        Panel3.Controls.Add(PreImpressao_AutorizacaoSaida2)
        Panel3.Controls.Add(ckbNotas)
        Panel3.Controls.Add(ckbMostraTranferencia)
        Panel3.Controls.Add(ckbDisciplinas)
        Panel3.Controls.Add(ckbDiscMatricula)
        Panel3.Controls.Add(GroupBox2)
        Panel3.Controls.Add(ckbEMR)
        Panel3.Controls.Add(ckbAnoTurma)
        Panel3.Controls.Add(GroupBox3)
        Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Panel3.Location = New System.Drawing.Point(0, 0)
        Panel3.Name = "Panel3"
        Panel3.Size = New System.Drawing.Size(381, 516)
        Panel3.TabIndex = 11
        '
        'GroupBox5
        '
        GroupBox5.Controls.Add(rbtnMostrarEnquadramento_Sim)
        GroupBox5.Controls.Add(rbtnMostrarEnquadramento_Nao)
        GroupBox5.CustomTemplate = "TemporarioTitulo"
        GroupBox5.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        GroupBox5.ForeColor = System.Drawing.Color.Blue
        GroupBox5.Location = New System.Drawing.Point(21, 710)
        GroupBox5.Name = "GroupBox5"
        GroupBox5.Size = New System.Drawing.Size(313, 68)
        GroupBox5.TabIndex = 4
        GroupBox5.TabStop = False
        GroupBox5.Text = "Incluir enquadramento da relação do EE com o aluno"
        '
        'rbtnMostrarEnquadramento_Sim
        '
        rbtnMostrarEnquadramento_Sim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        rbtnMostrarEnquadramento_Sim.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnMostrarEnquadramento_Sim.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtnMostrarEnquadramento_Sim.ForeColor = System.Drawing.Color.Blue
        rbtnMostrarEnquadramento_Sim.Location = New System.Drawing.Point(73, 36)
        rbtnMostrarEnquadramento_Sim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnMostrarEnquadramento_Sim.Name = "rbtnMostrarEnquadramento_Sim"
        rbtnMostrarEnquadramento_Sim.Size = New System.Drawing.Size(75, 24)
        rbtnMostrarEnquadramento_Sim.TabIndex = 5
        rbtnMostrarEnquadramento_Sim.Tag = "1"
        rbtnMostrarEnquadramento_Sim.Text = "Sim"
        '
        'rbtnMostrarEnquadramento_Nao
        '
        rbtnMostrarEnquadramento_Nao.Checked = True
        rbtnMostrarEnquadramento_Nao.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnMostrarEnquadramento_Nao.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtnMostrarEnquadramento_Nao.ForeColor = System.Drawing.Color.Blue
        rbtnMostrarEnquadramento_Nao.Location = New System.Drawing.Point(176, 36)
        rbtnMostrarEnquadramento_Nao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnMostrarEnquadramento_Nao.Name = "rbtnMostrarEnquadramento_Nao"
        rbtnMostrarEnquadramento_Nao.Size = New System.Drawing.Size(75, 24)
        rbtnMostrarEnquadramento_Nao.TabIndex = 6
        rbtnMostrarEnquadramento_Nao.Tag = "2"
        rbtnMostrarEnquadramento_Nao.Text = "Não"
        '
        'gbTitulo
        '
        gbTitulo.Controls.Add(rbtnMostrarConsentimentos_Sim)
        gbTitulo.Controls.Add(rbtnMostrarConsentimentos_Nao)
        gbTitulo.CustomTemplate = "TemporarioTitulo"
        gbTitulo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbTitulo.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        gbTitulo.ForeColor = System.Drawing.Color.Blue
        gbTitulo.Location = New System.Drawing.Point(21, 793)
        gbTitulo.Name = "gbTitulo"
        gbTitulo.Size = New System.Drawing.Size(313, 48)
        gbTitulo.TabIndex = 4
        gbTitulo.TabStop = False
        gbTitulo.Text = "Incluir consentimentos do EE"
        '
        'rbtnMostrarConsentimentos_Sim
        '
        rbtnMostrarConsentimentos_Sim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        rbtnMostrarConsentimentos_Sim.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnMostrarConsentimentos_Sim.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtnMostrarConsentimentos_Sim.ForeColor = System.Drawing.Color.Blue
        rbtnMostrarConsentimentos_Sim.Location = New System.Drawing.Point(73, 18)
        rbtnMostrarConsentimentos_Sim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnMostrarConsentimentos_Sim.Name = "rbtnMostrarConsentimentos_Sim"
        rbtnMostrarConsentimentos_Sim.Size = New System.Drawing.Size(75, 24)
        rbtnMostrarConsentimentos_Sim.TabIndex = 5
        rbtnMostrarConsentimentos_Sim.Tag = "1"
        rbtnMostrarConsentimentos_Sim.Text = "Sim"
        '
        'rbtnMostrarConsentimentos_Nao
        '
        rbtnMostrarConsentimentos_Nao.Checked = True
        rbtnMostrarConsentimentos_Nao.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnMostrarConsentimentos_Nao.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtnMostrarConsentimentos_Nao.ForeColor = System.Drawing.Color.Blue
        rbtnMostrarConsentimentos_Nao.Location = New System.Drawing.Point(176, 18)
        rbtnMostrarConsentimentos_Nao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnMostrarConsentimentos_Nao.Name = "rbtnMostrarConsentimentos_Nao"
        rbtnMostrarConsentimentos_Nao.Size = New System.Drawing.Size(75, 24)
        rbtnMostrarConsentimentos_Nao.TabIndex = 6
        rbtnMostrarConsentimentos_Nao.Tag = "2"
        rbtnMostrarConsentimentos_Nao.Text = "Não"
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Label1)
        GroupBox4.Controls.Add(txtComent)
        GroupBox4.Controls.Add(Label2)
        GroupBox4.Controls.Add(txtTextoRodape)
        GroupBox4.Controls.Add(txtTituloObs)
        GroupBox4.Controls.Add(Label3)
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Location = New System.Drawing.Point(16, 313)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(318, 200)
        GroupBox4.TabIndex = 11
        GroupBox4.TabStop = False
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.CustomTemplate = "LegendasFonteECor"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(3, 17)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(87, 13)
        Label1.TabIndex = 9
        Label1.Text = "Texto a mostrar no topo do boletim"
        '
        'txtComent
        '
        txtComent.AllowDrag = False
        txtComent.Location = New System.Drawing.Point(3, 33)
        txtComent.MaxLength = 100
        txtComent.Multiline = True
        txtComent.Name = "txtComent"
        txtComent.Size = New System.Drawing.Size(305, 46)
        txtComent.TabIndex = 8
        txtComent.Text = "O aluno será automaticamente inscrito no ano de escolaridade determinado pela avaliação final do 3º {0}"
        '
        'Label2
        '
        Label2.CustomTemplate = "LegendasFonteECor"
        Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(3, 84)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(305, 13)
        Label2.TabIndex = 9
        Label2.Text = "Título da nota de rodapé"
        '
        'txtTextoRodape
        '
        txtTextoRodape.AllowDrag = False
        txtTextoRodape.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightSteelBlue)
        txtTextoRodape.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        txtTextoRodape.ForeColor = System.Drawing.Color.DimGray
        txtTextoRodape.Location = New System.Drawing.Point(3, 148)
        txtTextoRodape.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        txtTextoRodape.Multiline = True
        txtTextoRodape.Name = "txtTextoRodape"
        txtTextoRodape.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        txtTextoRodape.Size = New System.Drawing.Size(305, 49)
        txtTextoRodape.TabIndex = 0
        txtTextoRodape.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Center
        '
        'txtTituloObs
        '
        txtTituloObs.AllowDrag = False
        txtTituloObs.Location = New System.Drawing.Point(3, 100)
        txtTituloObs.MaxLength = 100
        txtTituloObs.Multiline = True
        txtTituloObs.Name = "txtTituloObs"
        txtTituloObs.Size = New System.Drawing.Size(304, 22)
        txtTituloObs.TabIndex = 8
        txtTituloObs.Text = "Deve juntar a este impresso:"
        '
        'Label3
        '
        Label3.CustomTemplate = "LegendasFonteECor"
        Label3.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = System.Drawing.Color.Blue
        Label3.Location = New System.Drawing.Point(3, 130)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(304, 18)
        Label3.TabIndex = 9
        Label3.Text = "Texto da nota de rodapé"
        '
        'ckbEnsinoArticulado
        '
        ckbEnsinoArticulado.CustomTemplate = "TemporarioCheckBox"
        ckbEnsinoArticulado.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbEnsinoArticulado.ForeColor = System.Drawing.Color.Blue
        ckbEnsinoArticulado.Location = New System.Drawing.Point(28, 230)
        ckbEnsinoArticulado.Name = "ckbEnsinoArticulado"
        ckbEnsinoArticulado.Size = New System.Drawing.Size(301, 17)
        ckbEnsinoArticulado.TabIndex = 4
        ckbEnsinoArticulado.Text = "Mostrar ensino articulado"
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(rbtBoletim)
        GroupBox1.Controls.Add(rbtRenovacao)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        GroupBox1.Location = New System.Drawing.Point(16, 10)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(318, 46)
        GroupBox1.TabIndex = 7
        GroupBox1.TabStop = False
        GroupBox1.Text = "Titulo"
        '
        'rbtBoletim
        '
        rbtBoletim.Checked = True
        rbtBoletim.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtBoletim.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtBoletim.ForeColor = System.Drawing.Color.Blue
        rbtBoletim.Location = New System.Drawing.Point(12, 17)
        rbtBoletim.Name = "rbtBoletim"
        rbtBoletim.Size = New System.Drawing.Size(135, 17)
        rbtBoletim.TabIndex = 5
        rbtBoletim.Text = "Boletim de matrícula"
        '
        'rbtRenovacao
        '
        rbtRenovacao.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtRenovacao.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtRenovacao.ForeColor = System.Drawing.Color.Blue
        rbtRenovacao.Location = New System.Drawing.Point(159, 17)
        rbtRenovacao.Name = "rbtRenovacao"
        rbtRenovacao.Size = New System.Drawing.Size(154, 17)
        rbtRenovacao.TabIndex = 6
        rbtRenovacao.Text = "Renovação de matrícula"
        '
        'PreImpressao_AutorizacaoSaida2
        '
        PreImpressao_AutorizacaoSaida2.AutoSize = True
        PreImpressao_AutorizacaoSaida2.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.EnablePreventFocusChange
        PreImpressao_AutorizacaoSaida2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.GhostWhite)
        PreImpressao_AutorizacaoSaida2.Location = New System.Drawing.Point(16, 513)
        PreImpressao_AutorizacaoSaida2.Margin = New Gizmox.WebGUI.Forms.Padding(0, 0, 8, 0)
        PreImpressao_AutorizacaoSaida2.Name = "PreImpressao_AutorizacaoSaida1"
        PreImpressao_AutorizacaoSaida2.Size = New System.Drawing.Size(334, 72)
        PreImpressao_AutorizacaoSaida2.TabIndex = 10
        '
        'ckbNotas
        '
        ckbNotas.Checked = True
        ckbNotas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        ckbNotas.CustomTemplate = "TemporarioCheckBox"
        ckbNotas.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbNotas.ForeColor = System.Drawing.Color.Blue
        ckbNotas.Location = New System.Drawing.Point(28, 164)
        ckbNotas.Name = "ckbNotas"
        ckbNotas.Size = New System.Drawing.Size(225, 17)
        ckbNotas.TabIndex = 3
        ckbNotas.Text = "Com notas (da habilitação)"
        '
        'ckbMostraTranferencia
        '
        ckbMostraTranferencia.Checked = True
        ckbMostraTranferencia.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        ckbMostraTranferencia.CustomTemplate = "TemporarioCheckBox"
        ckbMostraTranferencia.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbMostraTranferencia.ForeColor = System.Drawing.Color.Blue
        ckbMostraTranferencia.Location = New System.Drawing.Point(28, 296)
        ckbMostraTranferencia.Name = "ckbMostraTranferencia"
        ckbMostraTranferencia.Size = New System.Drawing.Size(322, 17)
        ckbMostraTranferencia.TabIndex = 4
        ckbMostraTranferencia.Text = "Mostra transferência escola"
        '
        'ckbDisciplinas
        '
        ckbDisciplinas.Checked = True
        ckbDisciplinas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        ckbDisciplinas.CustomTemplate = "TemporarioCheckBox"
        ckbDisciplinas.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbDisciplinas.ForeColor = System.Drawing.Color.Blue
        ckbDisciplinas.Location = New System.Drawing.Point(28, 186)
        ckbDisciplinas.Name = "ckbDisciplinas"
        ckbDisciplinas.Size = New System.Drawing.Size(225, 17)
        ckbDisciplinas.TabIndex = 4
        ckbDisciplinas.Text = "Com disciplinas (da habilitação)"
        '
        'ckbDiscMatricula
        '
        ckbDiscMatricula.CustomTemplate = "TemporarioCheckBox"
        ckbDiscMatricula.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbDiscMatricula.ForeColor = System.Drawing.Color.Blue
        ckbDiscMatricula.Location = New System.Drawing.Point(28, 274)
        ckbDiscMatricula.Name = "ckbDiscMatricula"
        ckbDiscMatricula.Size = New System.Drawing.Size(306, 17)
        ckbDiscMatricula.TabIndex = 4
        ckbDiscMatricula.Text = "Mostrar apenas disciplinas da matrícula"
        '
        'ckbEMR
        '
        ckbEMR.CustomTemplate = "TemporarioCheckBox"
        ckbEMR.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbEMR.ForeColor = System.Drawing.Color.Blue
        ckbEMR.Location = New System.Drawing.Point(28, 208)
        ckbEMR.Name = "ckbEMR"
        ckbEMR.Size = New System.Drawing.Size(301, 17)
        ckbEMR.TabIndex = 4
        ckbEMR.Text = "Mostrar Educação Moral e Religiosa"
        '
        'ckbAnoTurma
        '
        ckbAnoTurma.CustomTemplate = "TemporarioCheckBox"
        ckbAnoTurma.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        ckbAnoTurma.ForeColor = System.Drawing.Color.Blue
        ckbAnoTurma.Location = New System.Drawing.Point(28, 252)
        ckbAnoTurma.Name = "ckbAnoTurma"
        ckbAnoTurma.Size = New System.Drawing.Size(322, 17)
        ckbAnoTurma.TabIndex = 4
        ckbAnoTurma.Text = "Mostra campos para ano e turma"
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(RadioButton1)
        GroupBox3.Controls.Add(rbtWord)
        GroupBox3.CustomTemplate = "TemporarioTitulo"
        GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        GroupBox3.ForeColor = System.Drawing.Color.Blue
        GroupBox3.Location = New System.Drawing.Point(16, 109)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New System.Drawing.Size(318, 46)
        GroupBox3.TabIndex = 3
        GroupBox3.TabStop = False
        GroupBox3.Text = "Formato"
        '
        'RadioButton1
        '
        RadioButton1.Checked = True
        RadioButton1.CustomTemplate = "TemporarioRadioButtonStyler"
        RadioButton1.ForeColor = System.Drawing.Color.Blue
        RadioButton1.Location = New System.Drawing.Point(159, 14)
        RadioButton1.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New System.Drawing.Size(57, 24)
        RadioButton1.TabIndex = 3
        RadioButton1.Tag = "2"
        RadioButton1.Text = "PDF"
        '
        'rbtWord
        '
        rbtWord.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        rbtWord.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtWord.ForeColor = System.Drawing.Color.Blue
        rbtWord.Location = New System.Drawing.Point(83, 14)
        rbtWord.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtWord.Name = "rbtWord"
        rbtWord.Size = New System.Drawing.Size(62, 24)
        rbtWord.TabIndex = 2
        rbtWord.Tag = "1"
        rbtWord.Text = "Word"
        '
        'Panel2
        '
        Panel2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Panel2.Controls.Add(btImprimir)
        Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Panel2.Location = New System.Drawing.Point(0, 516)
        Panel2.Name = "Panel2"
        Panel2.Size = New System.Drawing.Size(381, 26)
        Panel2.TabIndex = 2
        '
        'btImprimir
        '
        btImprimir.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right
        btImprimir.BackColor = System.Drawing.Color.White
        btImprimir.CustomTemplate = "Print"
        btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        btImprimir.ForeColor = System.Drawing.Color.Blue
        btImprimir.Location = New System.Drawing.Point(339, 1)
        btImprimir.Name = "btImprimir"
        btImprimir.Size = New System.Drawing.Size(23, 25)
        btImprimir.TabIndex = 0
        btImprimir.Text = "I"
        ToolTip1.SetToolTip(btImprimir, "Imprimir")
        '
        'rbtnLegendaFolhaSeparada_Sim
        '
        rbtnLegendaFolhaSeparada_Sim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        rbtnLegendaFolhaSeparada_Sim.Checked = True
        rbtnLegendaFolhaSeparada_Sim.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnLegendaFolhaSeparada_Sim.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtnLegendaFolhaSeparada_Sim.ForeColor = System.Drawing.Color.Blue
        rbtnLegendaFolhaSeparada_Sim.Location = New System.Drawing.Point(73, 18)
        rbtnLegendaFolhaSeparada_Sim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnLegendaFolhaSeparada_Sim.Name = "rbtnLegendaFolhaSeparada_Sim"
        rbtnLegendaFolhaSeparada_Sim.Size = New System.Drawing.Size(75, 24)
        rbtnLegendaFolhaSeparada_Sim.TabIndex = 5
        rbtnLegendaFolhaSeparada_Sim.Tag = "1"
        rbtnLegendaFolhaSeparada_Sim.Text = "Sim"
        '
        'rbtnLegendaFolhaSeparada_Nao
        '
        rbtnLegendaFolhaSeparada_Nao.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnLegendaFolhaSeparada_Nao.Font = New System.Drawing.Font("Trebuchet MS", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CByte(0))
        rbtnLegendaFolhaSeparada_Nao.ForeColor = System.Drawing.Color.Blue
        rbtnLegendaFolhaSeparada_Nao.Location = New System.Drawing.Point(176, 18)
        rbtnLegendaFolhaSeparada_Nao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnLegendaFolhaSeparada_Nao.Name = "rbtnLegendaFolhaSeparada_Nao"
        rbtnLegendaFolhaSeparada_Nao.Size = New System.Drawing.Size(75, 24)
        rbtnLegendaFolhaSeparada_Nao.TabIndex = 6
        rbtnLegendaFolhaSeparada_Nao.Tag = "2"
        rbtnLegendaFolhaSeparada_Nao.Text = "Não"
        '
        'GroupBox6
        '
        GroupBox6.Controls.Add(rbtnLegendaFolhaSeparada_Sim)
        GroupBox6.Controls.Add(rbtnLegendaFolhaSeparada_Nao)
        GroupBox6.CustomTemplate = "TemporarioTitulo"
        GroupBox6.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox6.Font = New System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CByte(0))
        GroupBox6.ForeColor = System.Drawing.Color.Blue
        GroupBox6.Location = New System.Drawing.Point(21, 857)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Size = New System.Drawing.Size(313, 48)
        GroupBox6.TabIndex = 4
        GroupBox6.TabStop = False
        GroupBox6.Text = "Legenda em folha separada"
        '
        'JEscolhaNotasDisciplinasS12
        '
        BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Controls.Add(Panel3)
        Controls.Add(Panel2)
        CustomTemplate = "PopUpMove"
        Size = New System.Drawing.Size(381, 542)
        Text = "CONFIGURAÇÃO DA IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        GroupBox5.ResumeLayout(False)
        gbTitulo.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        GroupBox6.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents ckbNotas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents rbtBoletim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtRenovacao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbEMR As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents RadioButton1 As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtWord As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbAnoTurma As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents GroupBox3 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtTituloObs As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents ckbDiscMatricula As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbMostraTranferencia As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Private WithEvents ckbEnsinoArticulado As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtTextoRodape As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents GroupBox4 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents PreImpressao_AutorizacaoSaida2 As EnsinoBasico.PreImpressao_AutorizacaoSaida
    Private WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents txtComent As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents gbTitulo As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnMostrarConsentimentos_Sim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnMostrarConsentimentos_Nao As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents GroupBox5 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnMostrarEnquadramento_Sim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnMostrarEnquadramento_Nao As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents GroupBox6 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnLegendaFolhaSeparada_Sim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnLegendaFolhaSeparada_Nao As Gizmox.WebGUI.Forms.RadioButton
End Class
