<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherModuloData
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblDisciplina = New Gizmox.WebGUI.Forms.Label()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.LbData = New Gizmox.WebGUI.Forms.Label()
        Me.cmbModulos = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbDatas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.chkAlunosTurno = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinatura = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkHoras = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAlunoNotaZero = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemEquivalencias = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cmbDisciplinas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.chkHoras3AnosCurso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasRecuperada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNotasObs = New Gizmox.WebGUI.Forms.CheckBox()
        Me.flpPrePrint = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.pnlDisciplina = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlModulo = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlData = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlBtImprimir = New Gizmox.WebGUI.Forms.Panel()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.flpPrePrint.SuspendLayout()
        Me.pnlDisciplina.SuspendLayout()
        Me.pnlModulo.SuspendLayout()
        Me.pnlData.SuspendLayout()
        Me.pnlBtImprimir.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(4, 3)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(46, 18)
        Label1.TabIndex = 3
        Label1.Text = "Módulo"
        '
        'lblDisciplina
        '
        Me.lblDisciplina.CustomTemplate = "TemporarioLegendas"
        Me.lblDisciplina.ForeColor = System.Drawing.Color.Blue
        Me.lblDisciplina.Location = New System.Drawing.Point(1, 2)
        Me.lblDisciplina.Name = "lblDisciplina"
        Me.lblDisciplina.Size = New System.Drawing.Size(50, 18)
        Me.lblDisciplina.TabIndex = 3
        Me.lblDisciplina.Text = "Disciplina"
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(265, 4)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(23, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'LbData
        '
        Me.LbData.CustomTemplate = "TemporarioLegendas"
        Me.LbData.ForeColor = System.Drawing.Color.Blue
        Me.LbData.Location = New System.Drawing.Point(4, 3)
        Me.LbData.Name = "LbData"
        Me.LbData.Size = New System.Drawing.Size(46, 18)
        Me.LbData.TabIndex = 4
        Me.LbData.Text = "Data"
        '
        'cmbModulos
        '
        Me.cmbModulos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbModulos.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbModulos.CustomTemplate = "TemporarioComboBox"
        Me.cmbModulos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbModulos.ForeColor = System.Drawing.Color.DimGray
        Me.cmbModulos.Location = New System.Drawing.Point(58, 2)
        Me.cmbModulos.Name = "cmbModulos"
        Me.cmbModulos.Size = New System.Drawing.Size(211, 21)
        Me.cmbModulos.TabIndex = 5
        '
        'cmbDatas
        '
        Me.cmbDatas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDatas.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbDatas.CustomTemplate = "TemporarioComboBox"
        Me.cmbDatas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatas.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDatas.Location = New System.Drawing.Point(58, 2)
        Me.cmbDatas.Name = "cmbDatas"
        Me.cmbDatas.Size = New System.Drawing.Size(96, 21)
        Me.cmbDatas.TabIndex = 6
        '
        'chkAlunosTurno
        '
        Me.chkAlunosTurno.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAlunosTurno.CustomTemplate = "TemporarioCheckBox"
        Me.chkAlunosTurno.ForeColor = System.Drawing.Color.Blue
        Me.chkAlunosTurno.Location = New System.Drawing.Point(3, 174)
        Me.chkAlunosTurno.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkAlunosTurno.Name = "chkAlunosTurno"
        Me.chkAlunosTurno.Size = New System.Drawing.Size(219, 19)
        Me.chkAlunosTurno.TabIndex = 7
        Me.chkAlunosTurno.Text = "Só alunos do turno"
        '
        'chkAssinatura
        '
        Me.chkAssinatura.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinatura.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinatura.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinatura.Location = New System.Drawing.Point(3, 148)
        Me.chkAssinatura.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkAssinatura.Name = "chkAssinatura"
        Me.chkAssinatura.Size = New System.Drawing.Size(219, 20)
        Me.chkAssinatura.TabIndex = 7
        Me.chkAssinatura.Text = "Assinatura dos alunos"
        '
        'chkHoras
        '
        Me.chkHoras.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHoras.Checked = True
        Me.chkHoras.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkHoras.CustomTemplate = "TemporarioCheckBox"
        Me.chkHoras.ForeColor = System.Drawing.Color.Blue
        Me.chkHoras.Location = New System.Drawing.Point(3, 199)
        Me.chkHoras.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkHoras.Name = "chkHoras"
        Me.chkHoras.Size = New System.Drawing.Size(219, 20)
        Me.chkHoras.TabIndex = 7
        Me.chkHoras.Text = "Imprimir com horas"
        '
        'chkAlunoNotaZero
        '
        Me.chkAlunoNotaZero.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAlunoNotaZero.CustomTemplate = "TemporarioCheckBox"
        Me.chkAlunoNotaZero.ForeColor = System.Drawing.Color.Blue
        Me.chkAlunoNotaZero.Location = New System.Drawing.Point(3, 225)
        Me.chkAlunoNotaZero.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkAlunoNotaZero.Name = "chkAlunoNotaZero"
        Me.chkAlunoNotaZero.Size = New System.Drawing.Size(219, 20)
        Me.chkAlunoNotaZero.TabIndex = 7
        Me.chkAlunoNotaZero.Text = "Incluir alunos s/ avaliação"
        Me.chkAlunoNotaZero.Visible = False
        '
        'chkMostraDataImpressao
        '
        Me.chkMostraDataImpressao.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraDataImpressao.Checked = True
        Me.chkMostraDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMostraDataImpressao.CustomTemplate = "TemporarioCheckBox"
        Me.chkMostraDataImpressao.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraDataImpressao.Location = New System.Drawing.Point(3, 251)
        Me.chkMostraDataImpressao.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkMostraDataImpressao.Name = "chkMostraDataImpressao"
        Me.chkMostraDataImpressao.Size = New System.Drawing.Size(219, 20)
        Me.chkMostraDataImpressao.TabIndex = 7
        Me.chkMostraDataImpressao.Text = "Colocar data de impressão"
        '
        'chkSemEquivalencias
        '
        Me.chkSemEquivalencias.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSemEquivalencias.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemEquivalencias.ForeColor = System.Drawing.Color.Blue
        Me.chkSemEquivalencias.Location = New System.Drawing.Point(3, 277)
        Me.chkSemEquivalencias.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkSemEquivalencias.Name = "chkSemEquivalencias"
        Me.chkSemEquivalencias.Size = New System.Drawing.Size(219, 19)
        Me.chkSemEquivalencias.TabIndex = 7
        Me.chkSemEquivalencias.Text = "Não incluir notas por equivalência"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(3, 302)
        Me.chkWord.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(219, 19)
        Me.chkWord.TabIndex = 7
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(3, 327)
        Me.chkExcel.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(219, 19)
        Me.chkExcel.TabIndex = 7
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'cmbDisciplinas
        '
        Me.cmbDisciplinas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDisciplinas.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbDisciplinas.CustomTemplate = "TemporarioComboBox"
        Me.cmbDisciplinas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisciplinas.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDisciplinas.Location = New System.Drawing.Point(58, 2)
        Me.cmbDisciplinas.Name = "cmbDisciplinas"
        Me.cmbDisciplinas.Size = New System.Drawing.Size(211, 21)
        Me.cmbDisciplinas.TabIndex = 5
        '
        'chkHoras3AnosCurso
        '
        Me.chkHoras3AnosCurso.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHoras3AnosCurso.CustomTemplate = "TemporarioCheckBox"
        Me.chkHoras3AnosCurso.ForeColor = System.Drawing.Color.Blue
        Me.chkHoras3AnosCurso.Location = New System.Drawing.Point(3, 29)
        Me.chkHoras3AnosCurso.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkHoras3AnosCurso.Name = "chkHoras3AnosCurso"
        Me.chkHoras3AnosCurso.Size = New System.Drawing.Size(219, 20)
        Me.chkHoras3AnosCurso.TabIndex = 7
        Me.chkHoras3AnosCurso.Text = "Incluir horas de todos os anos do Curso"
        '
        'chkFaltasRecuperada
        '
        Me.chkFaltasRecuperada.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasRecuperada.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasRecuperada.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasRecuperada.Location = New System.Drawing.Point(3, 3)
        Me.chkFaltasRecuperada.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkFaltasRecuperada.Name = "chkFaltasRecuperada"
        Me.chkFaltasRecuperada.Size = New System.Drawing.Size(219, 20)
        Me.chkFaltasRecuperada.TabIndex = 7
        Me.chkFaltasRecuperada.Text = "Incluir faltas recuperadas"
        '
        'chkNotasObs
        '
        Me.chkNotasObs.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotasObs.CustomTemplate = "TemporarioCheckBox"
        Me.chkNotasObs.ForeColor = System.Drawing.Color.Blue
        Me.chkNotasObs.Location = New System.Drawing.Point(3, 352)
        Me.chkNotasObs.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.chkNotasObs.Name = "chkNotasObs"
        Me.chkNotasObs.Size = New System.Drawing.Size(219, 19)
        Me.chkNotasObs.TabIndex = 7
        Me.chkNotasObs.Text = "Incluir informações"
        '
        'flpPrePrint
        '
        Me.flpPrePrint.Controls.Add(Me.chkFaltasRecuperada)
        Me.flpPrePrint.Controls.Add(Me.chkHoras3AnosCurso)
        Me.flpPrePrint.Controls.Add(Me.pnlDisciplina)
        Me.flpPrePrint.Controls.Add(Me.pnlModulo)
        Me.flpPrePrint.Controls.Add(Me.pnlData)
        Me.flpPrePrint.Controls.Add(Me.chkAssinatura)
        Me.flpPrePrint.Controls.Add(Me.chkAlunosTurno)
        Me.flpPrePrint.Controls.Add(Me.chkHoras)
        Me.flpPrePrint.Controls.Add(Me.chkAlunoNotaZero)
        Me.flpPrePrint.Controls.Add(Me.chkMostraDataImpressao)
        Me.flpPrePrint.Controls.Add(Me.chkSemEquivalencias)
        Me.flpPrePrint.Controls.Add(Me.chkWord)
        Me.flpPrePrint.Controls.Add(Me.chkExcel)
        Me.flpPrePrint.Controls.Add(Me.chkNotasObs)
        Me.flpPrePrint.Location = New System.Drawing.Point(11, 11)
        Me.flpPrePrint.Name = "flpPrePrint"
        Me.flpPrePrint.Size = New System.Drawing.Size(286, 376)
        Me.flpPrePrint.TabIndex = 8
        '
        'pnlDisciplina
        '
        Me.pnlDisciplina.Controls.Add(Me.cmbDisciplinas)
        Me.pnlDisciplina.Controls.Add(Me.lblDisciplina)
        Me.pnlDisciplina.Location = New System.Drawing.Point(3, 55)
        Me.pnlDisciplina.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.pnlDisciplina.Name = "pnlDisciplina"
        Me.pnlDisciplina.Size = New System.Drawing.Size(279, 25)
        Me.pnlDisciplina.TabIndex = 9
        '
        'pnlModulo
        '
        Me.pnlModulo.Controls.Add(Me.cmbModulos)
        Me.pnlModulo.Controls.Add(Label1)
        Me.pnlModulo.Location = New System.Drawing.Point(3, 86)
        Me.pnlModulo.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.pnlModulo.Name = "pnlModulo"
        Me.pnlModulo.Size = New System.Drawing.Size(279, 25)
        Me.pnlModulo.TabIndex = 9
        '
        'pnlData
        '
        Me.pnlData.Controls.Add(Me.cmbDatas)
        Me.pnlData.Controls.Add(Me.LbData)
        Me.pnlData.Location = New System.Drawing.Point(3, 117)
        Me.pnlData.Margin = New Gizmox.WebGUI.Forms.Padding(3)
        Me.pnlData.Name = "pnlData"
        Me.pnlData.Size = New System.Drawing.Size(279, 25)
        Me.pnlData.TabIndex = 9
        '
        'pnlBtImprimir
        '
        Me.pnlBtImprimir.Controls.Add(Me.BtImprimir)
        Me.pnlBtImprimir.Dock = Gizmox.WebGUI.Forms.DockStyle.Right
        Me.pnlBtImprimir.Location = New System.Drawing.Point(0, 391)
        Me.pnlBtImprimir.Margin = New Gizmox.WebGUI.Forms.Padding(0, 6, 0, 0)
        Me.pnlBtImprimir.Name = "pnlBtImprimir"
        Me.pnlBtImprimir.Size = New System.Drawing.Size(300, 38)
        Me.pnlBtImprimir.TabIndex = 9
        '
        'JEscolherModuloData
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.flpPrePrint)
        Me.Controls.Add(Me.pnlBtImprimir)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(300, 429)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.flpPrePrint.ResumeLayout(False)
        Me.pnlDisciplina.ResumeLayout(False)
        Me.pnlModulo.ResumeLayout(False)
        Me.pnlData.ResumeLayout(False)
        Me.pnlBtImprimir.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents LbData As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbModulos As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents cmbDatas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents chkAlunosTurno As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinatura As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkHoras As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAlunoNotaZero As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraDataImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemEquivalencias As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cmbDisciplinas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents chkHoras3AnosCurso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasRecuperada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents lblDisciplina As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkNotasObs As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents flpPrePrint As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Friend WithEvents pnlBtImprimir As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlDisciplina As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlModulo As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlData As Gizmox.WebGUI.Forms.Panel

End Class
