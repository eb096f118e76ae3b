<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JConfigS03F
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

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        Me.rbtnOmitido = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnCompleto = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnAbreviado = New Gizmox.WebGUI.Forms.RadioButton()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.ckbSemAverNegativos = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ckbSemAverPositivos = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ckbSemAver = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtComAverbamento = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ckbEstatistica = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbNotasEmPontos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbAlineas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbSombreado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbCIFPositivoComReprovacao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.PreImpressao_PDF_DOC_Excel1 = New EnsinoBasico.PreImpressao_PDF_DOC_Excel()
        Me.ckbMostraFaltasExcluidos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ckbMostrarCIFNegativo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cbxMostraFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkLinhas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.rbtn2Fase = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtn1Fase = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnTodasFases = New Gizmox.WebGUI.Forms.RadioButton()
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.GroupBoxFase = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.GroupBoxFase.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnOmitido)
        GroupBox2.Controls.Add(Me.rbtnCompleto)
        GroupBox2.Controls.Add(Me.rbtnAbreviado)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(11, 81)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(316, 68)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Formato do nome"
        '
        'rbtnOmitido
        '
        Me.rbtnOmitido.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnOmitido.ForeColor = System.Drawing.Color.Blue
        Me.rbtnOmitido.Location = New System.Drawing.Point(236, 23)
        Me.rbtnOmitido.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnOmitido.Name = "rbtnOmitido"
        Me.rbtnOmitido.Size = New System.Drawing.Size(62, 24)
        Me.rbtnOmitido.TabIndex = 3
        Me.rbtnOmitido.Tag = "2"
        Me.rbtnOmitido.Text = "Omitido"
        '
        'rbtnCompleto
        '
        Me.rbtnCompleto.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnCompleto.ForeColor = System.Drawing.Color.Blue
        Me.rbtnCompleto.Location = New System.Drawing.Point(127, 23)
        Me.rbtnCompleto.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnCompleto.Name = "rbtnCompleto"
        Me.rbtnCompleto.Size = New System.Drawing.Size(75, 24)
        Me.rbtnCompleto.TabIndex = 3
        Me.rbtnCompleto.Tag = "2"
        Me.rbtnCompleto.Text = "Completo"
        '
        'rbtnAbreviado
        '
        Me.rbtnAbreviado.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnAbreviado.Checked = True
        Me.rbtnAbreviado.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnAbreviado.ForeColor = System.Drawing.Color.Blue
        Me.rbtnAbreviado.Location = New System.Drawing.Point(15, 23)
        Me.rbtnAbreviado.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnAbreviado.Name = "rbtnAbreviado"
        Me.rbtnAbreviado.Size = New System.Drawing.Size(75, 24)
        Me.rbtnAbreviado.TabIndex = 2
        Me.rbtnAbreviado.Tag = "1"
        Me.rbtnAbreviado.Text = "Abreviado"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(300, 561)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'ckbSemAverNegativos
        '
        Me.ckbSemAverNegativos.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.ckbSemAverNegativos.ForeColor = System.Drawing.Color.Blue
        Me.ckbSemAverNegativos.Location = New System.Drawing.Point(81, 269)
        Me.ckbSemAverNegativos.Name = "ckbSemAverNegativos"
        Me.ckbSemAverNegativos.Size = New System.Drawing.Size(216, 17)
        Me.ckbSemAverNegativos.TabIndex = 10
        Me.ckbSemAverNegativos.Text = "Sem Averbamentos Negativos"
        '
        'ckbSemAverPositivos
        '
        Me.ckbSemAverPositivos.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.ckbSemAverPositivos.ForeColor = System.Drawing.Color.Blue
        Me.ckbSemAverPositivos.Location = New System.Drawing.Point(81, 246)
        Me.ckbSemAverPositivos.Name = "ckbSemAverPositivos"
        Me.ckbSemAverPositivos.Size = New System.Drawing.Size(210, 17)
        Me.ckbSemAverPositivos.TabIndex = 9
        Me.ckbSemAverPositivos.Text = "Sem Averbamentos Positivos"
        '
        'ckbSemAver
        '
        Me.ckbSemAver.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.ckbSemAver.ForeColor = System.Drawing.Color.Blue
        Me.ckbSemAver.Location = New System.Drawing.Point(81, 224)
        Me.ckbSemAver.Name = "ckbSemAver"
        Me.ckbSemAver.Size = New System.Drawing.Size(160, 17)
        Me.ckbSemAver.TabIndex = 8
        Me.ckbSemAver.Text = "Sem Averbamento"
        '
        'rbtComAverbamento
        '
        Me.rbtComAverbamento.Checked = True
        Me.rbtComAverbamento.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtComAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.rbtComAverbamento.Location = New System.Drawing.Point(81, 202)
        Me.rbtComAverbamento.Name = "rbtComAverbamento"
        Me.rbtComAverbamento.Size = New System.Drawing.Size(161, 17)
        Me.rbtComAverbamento.TabIndex = 7
        Me.rbtComAverbamento.Text = "Com Averbamento"
        '
        'ckbEstatistica
        '
        Me.ckbEstatistica.CustomTemplate = "TemporarioCheckBox"
        Me.ckbEstatistica.ForeColor = System.Drawing.Color.Blue
        Me.ckbEstatistica.Location = New System.Drawing.Point(81, 156)
        Me.ckbEstatistica.Name = "ckbEstatistica"
        Me.ckbEstatistica.Size = New System.Drawing.Size(122, 17)
        Me.ckbEstatistica.TabIndex = 11
        Me.ckbEstatistica.Text = "Estatistica"
        '
        'ckbNotasEmPontos
        '
        Me.ckbNotasEmPontos.CustomTemplate = "TemporarioCheckBox"
        Me.ckbNotasEmPontos.ForeColor = System.Drawing.Color.Blue
        Me.ckbNotasEmPontos.Location = New System.Drawing.Point(81, 294)
        Me.ckbNotasEmPontos.Name = "ckbNotasEmPontos"
        Me.ckbNotasEmPontos.Size = New System.Drawing.Size(204, 17)
        Me.ckbNotasEmPontos.TabIndex = 11
        Me.ckbNotasEmPontos.Text = "Notas de exame em pontos"
        '
        'ckbAlineas
        '
        Me.ckbAlineas.CustomTemplate = "TemporarioCheckBox"
        Me.ckbAlineas.ForeColor = System.Drawing.Color.Blue
        Me.ckbAlineas.Location = New System.Drawing.Point(81, 177)
        Me.ckbAlineas.Name = "ckbAlineas"
        Me.ckbAlineas.Size = New System.Drawing.Size(204, 17)
        Me.ckbAlineas.TabIndex = 11
        Me.ckbAlineas.Text = "Alineas"
        '
        'ckbSombreado
        '
        Me.ckbSombreado.CustomTemplate = "TemporarioCheckBox"
        Me.ckbSombreado.ForeColor = System.Drawing.Color.Blue
        Me.ckbSombreado.Location = New System.Drawing.Point(81, 316)
        Me.ckbSombreado.Name = "ckbSombreado"
        Me.ckbSombreado.Size = New System.Drawing.Size(204, 17)
        Me.ckbSombreado.TabIndex = 11
        Me.ckbSombreado.Text = "Sombreado"
        '
        'ckbCIFPositivoComReprovacao
        '
        Me.ckbCIFPositivoComReprovacao.CustomTemplate = "TemporarioCheckBox"
        Me.ckbCIFPositivoComReprovacao.ForeColor = System.Drawing.Color.Blue
        Me.ckbCIFPositivoComReprovacao.Location = New System.Drawing.Point(81, 338)
        Me.ckbCIFPositivoComReprovacao.Name = "ckbCIFPositivoComReprovacao"
        Me.ckbCIFPositivoComReprovacao.Size = New System.Drawing.Size(204, 17)
        Me.ckbCIFPositivoComReprovacao.TabIndex = 11
        Me.ckbCIFPositivoComReprovacao.Text = "Com CIF positivo com reprovação"
        '
        'PreImpressao_PDF_DOC_Excel1
        '
        Me.PreImpressao_PDF_DOC_Excel1.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.EnablePreventFocusChange
        Me.PreImpressao_PDF_DOC_Excel1.Location = New System.Drawing.Point(8, 4)
        Me.PreImpressao_PDF_DOC_Excel1.Name = "PreImpressao_PDF_DOC_Excel1"
        Me.PreImpressao_PDF_DOC_Excel1.Size = New System.Drawing.Size(324, 77)
        Me.PreImpressao_PDF_DOC_Excel1.TabIndex = 12
        '
        'ckbMostraFaltasExcluidos
        '
        Me.ckbMostraFaltasExcluidos.CustomTemplate = "TemporarioCheckBox"
        Me.ckbMostraFaltasExcluidos.ForeColor = System.Drawing.Color.Blue
        Me.ckbMostraFaltasExcluidos.Location = New System.Drawing.Point(81, 366)
        Me.ckbMostraFaltasExcluidos.Name = "ckbMostraFaltasExcluidos"
        Me.ckbMostraFaltasExcluidos.Size = New System.Drawing.Size(204, 17)
        Me.ckbMostraFaltasExcluidos.TabIndex = 11
        Me.ckbMostraFaltasExcluidos.Text = "Mostrar faltas se excluído por faltas"
        '
        'ckbMostrarCIFNegativo
        '
        Me.ckbMostrarCIFNegativo.CustomTemplate = "TemporarioCheckBox"
        Me.ckbMostrarCIFNegativo.ForeColor = System.Drawing.Color.Blue
        Me.ckbMostrarCIFNegativo.Location = New System.Drawing.Point(81, 388)
        Me.ckbMostrarCIFNegativo.Name = "ckbMostrarCIFNegativo"
        Me.ckbMostrarCIFNegativo.Size = New System.Drawing.Size(204, 32)
        Me.ckbMostrarCIFNegativo.TabIndex = 11
        Me.ckbMostrarCIFNegativo.Text = "Mostrar CIF negativa que dê acesso a exame"
        '
        'cbxMostraFaltas
        '
        Me.cbxMostraFaltas.Checked = True
        Me.cbxMostraFaltas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.cbxMostraFaltas.CustomTemplate = "TemporarioCheckBox"
        Me.cbxMostraFaltas.ForeColor = System.Drawing.Color.Blue
        Me.cbxMostraFaltas.Location = New System.Drawing.Point(81, 420)
        Me.cbxMostraFaltas.Name = "cbxMostraFaltas"
        Me.cbxMostraFaltas.Size = New System.Drawing.Size(204, 32)
        Me.cbxMostraFaltas.TabIndex = 11
        Me.cbxMostraFaltas.Text = "Mostrar registo de faltas"
        '
        'chkLinhas
        '
        Me.chkLinhas.CustomTemplate = "TemporarioCheckBox"
        Me.chkLinhas.ForeColor = System.Drawing.Color.Blue
        Me.chkLinhas.Location = New System.Drawing.Point(81, 451)
        Me.chkLinhas.Name = "chkLinhas"
        Me.chkLinhas.Size = New System.Drawing.Size(204, 17)
        Me.chkLinhas.TabIndex = 11
        Me.chkLinhas.Text = "Linhas a separar registos"
        '
        'rbtn2Fase
        '
        Me.rbtn2Fase.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtn2Fase.ForeColor = System.Drawing.Color.Blue
        Me.rbtn2Fase.Location = New System.Drawing.Point(236, 23)
        Me.rbtn2Fase.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtn2Fase.Name = "rbtn2Fase"
        Me.rbtn2Fase.Size = New System.Drawing.Size(65, 24)
        Me.rbtn2Fase.TabIndex = 3
        Me.rbtn2Fase.Tag = "2"
        Me.rbtn2Fase.Text = "2.ª fase"
        '
        'rbtn1Fase
        '
        Me.rbtn1Fase.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtn1Fase.ForeColor = System.Drawing.Color.Blue
        Me.rbtn1Fase.Location = New System.Drawing.Point(116, 23)
        Me.rbtn1Fase.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtn1Fase.Name = "rbtn1Fase"
        Me.rbtn1Fase.Size = New System.Drawing.Size(65, 24)
        Me.rbtn1Fase.TabIndex = 3
        Me.rbtn1Fase.Tag = "2"
        Me.rbtn1Fase.Text = "1.ª fase"
        '
        'rbtnTodasFases
        '
        Me.rbtnTodasFases.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnTodasFases.Checked = True
        Me.rbtnTodasFases.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnTodasFases.ForeColor = System.Drawing.Color.Blue
        Me.rbtnTodasFases.Location = New System.Drawing.Point(15, 23)
        Me.rbtnTodasFases.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnTodasFases.Name = "rbtnTodasFases"
        Me.rbtnTodasFases.Size = New System.Drawing.Size(75, 24)
        Me.rbtnTodasFases.TabIndex = 2
        Me.rbtnTodasFases.Tag = "1"
        Me.rbtnTodasFases.Text = "Todas"
        '
        'GroupBoxFase
        '
        Me.GroupBoxFase.Controls.Add(Me.rbtn2Fase)
        Me.GroupBoxFase.Controls.Add(Me.rbtn1Fase)
        Me.GroupBoxFase.Controls.Add(Me.rbtnTodasFases)
        Me.GroupBoxFase.CustomTemplate = "TemporarioTitulo"
        Me.GroupBoxFase.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBoxFase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBoxFase.ForeColor = System.Drawing.Color.Blue
        Me.GroupBoxFase.Location = New System.Drawing.Point(12, 481)
        Me.GroupBoxFase.Name = "GroupBoxFase"
        Me.GroupBoxFase.Size = New System.Drawing.Size(316, 68)
        Me.GroupBoxFase.TabIndex = 3
        Me.GroupBoxFase.TabStop = False
        Me.GroupBoxFase.Text = "Fase"
        '
        'JConfigS03F
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.GroupBoxFase)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(Me.chkLinhas)
        Me.Controls.Add(Me.cbxMostraFaltas)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.ckbMostrarCIFNegativo)
        Me.Controls.Add(Me.ckbMostraFaltasExcluidos)
        Me.Controls.Add(Me.PreImpressao_PDF_DOC_Excel1)
        Me.Controls.Add(Me.ckbCIFPositivoComReprovacao)
        Me.Controls.Add(Me.ckbSombreado)
        Me.Controls.Add(Me.ckbAlineas)
        Me.Controls.Add(Me.ckbNotasEmPontos)
        Me.Controls.Add(Me.ckbEstatistica)
        Me.Controls.Add(Me.ckbSemAverNegativos)
        Me.Controls.Add(Me.ckbSemAverPositivos)
        Me.Controls.Add(Me.ckbSemAver)
        Me.Controls.Add(Me.rbtComAverbamento)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(340, 598)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        Me.GroupBoxFase.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents ckbSemAverNegativos As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbSemAverPositivos As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbSemAver As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtComAverbamento As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbEstatistica As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbNotasEmPontos As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbAlineas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbSombreado As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents ckbCIFPositivoComReprovacao As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents PreImpressao_PDF_DOC_Excel1 As PreImpressao_PDF_DOC_Excel
    Private WithEvents ckbMostraFaltasExcluidos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents ckbMostrarCIFNegativo As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents cbxMostraFaltas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkLinhas As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents rbtnOmitido As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnCompleto As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnAbreviado As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtn2Fase As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtn1Fase As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnTodasFases As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents GroupBoxFase As Gizmox.WebGUI.Forms.GroupBox
End Class
