Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolheImpressaoComunicacaoDeFaltas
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
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.chklsbFaltas = New Gizmox.WebGUI.Forms.CheckedListBox()
        Me.btnApplyObs = New Gizmox.WebGUI.Forms.Button()
        Me.chkAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.lvAlunos = New Gizmox.WebGUI.Forms.ListView()
        Me.dtpInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.dtpTermo = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.gbRecuperacaoFaltas = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtnNaoRF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSimRF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.grpBoxFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.EB0281 = New EB028()
        Dim Panel2 As Gizmox.WebGUI.Forms.Panel = New Gizmox.WebGUI.Forms.Panel()
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim ColumnHeader1 As Gizmox.WebGUI.Forms.ColumnHeader = New Gizmox.WebGUI.Forms.ColumnHeader()
        Dim ColumnHeader2 As Gizmox.WebGUI.Forms.ColumnHeader = New Gizmox.WebGUI.Forms.ColumnHeader()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Panel2.SuspendLayout()
        GroupBox4.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox2.SuspendLayout()
        Me.gbRecuperacaoFaltas.SuspendLayout()
        Me.grpBoxFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Panel2.BackgroundImageLayout = Gizmox.WebGUI.Forms.ImageLayout.Stretch
        Panel2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.SystemColors.Control, System.Drawing.Color))
        Panel2.BorderStyle = CType(3, Gizmox.WebGUI.Forms.BorderStyle)
        Panel2.Controls.Add(Me.EB0281)
        Panel2.Controls.Add(Me.btnSave)
        Panel2.Dock = CType(4, Gizmox.WebGUI.Forms.DockStyle)
        Panel2.Location = New System.Drawing.Point(0, 443)
        Panel2.Name = "pnlButtom"
        Panel2.Size = New System.Drawing.Size(739, 26)
        Panel2.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.BackgroundImageLayout = Gizmox.WebGUI.Forms.ImageLayout.Center
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(709, 1)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "G"
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.chklsbFaltas)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(434, 15)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(300, 134)
        GroupBox4.TabIndex = 2
        GroupBox4.TabStop = False
        GroupBox4.Text = "Tipos de faltas"
        '
        'chklsbFaltas
        '
        Me.chklsbFaltas.CheckOnClick = True
        Me.chklsbFaltas.CustomTemplate = "CheckedListBox"
        Me.chklsbFaltas.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.chklsbFaltas.Location = New System.Drawing.Point(3, 17)
        Me.chklsbFaltas.Name = "chklsbFaltas"
        Me.chklsbFaltas.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.One
        Me.chklsbFaltas.Size = New System.Drawing.Size(294, 100)
        Me.chklsbFaltas.TabIndex = 0
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.btnApplyObs)
        GroupBox1.Controls.Add(Me.chkAll)
        GroupBox1.Controls.Add(Me.lvAlunos)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Location = New System.Drawing.Point(3, 149)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(731, 286)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Alunos"
        '
        'btnApplyObs
        '
        Me.btnApplyObs.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnApplyObs.BackColor = System.Drawing.Color.White
        Me.btnApplyObs.CustomTemplate = "BtLetraA"
        Me.btnApplyObs.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApplyObs.ForeColor = System.Drawing.Color.Blue
        Me.btnApplyObs.Location = New System.Drawing.Point(644, 21)
        Me.btnApplyObs.Name = "btnApplyObs"
        Me.btnApplyObs.Size = New System.Drawing.Size(20, 20)
        Me.btnApplyObs.TabIndex = 2
        Me.btnApplyObs.Text = "A"
        Me.ToolTip1.SetToolTip(Me.btnApplyObs, "Aplicar as observações do aluno selecionado aos restantes alunos.")
        '
        'chkAll
        '
        Me.chkAll.Location = New System.Drawing.Point(11, 17)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(15, 24)
        Me.chkAll.TabIndex = 0
        Me.chkAll.Text = " "
        '
        'lvAlunos
        '
        Me.lvAlunos.AutoGenerateColumns = True
        Me.lvAlunos.CheckBoxes = True
        Me.lvAlunos.Columns.AddRange(New Gizmox.WebGUI.Forms.ColumnHeader() {ColumnHeader1, ColumnHeader2})
        Me.lvAlunos.CustomTemplate = "LVHeaderStyle LVTemporarioNovoStyle"
        Me.lvAlunos.DataMember = Nothing
        Me.lvAlunos.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.lvAlunos.ItemsPerPage = 20
        Me.lvAlunos.Location = New System.Drawing.Point(3, 17)
        Me.lvAlunos.Name = "lvAlunos"
        Me.lvAlunos.ShowItemToolTips = False
        Me.lvAlunos.Size = New System.Drawing.Size(725, 266)
        Me.lvAlunos.TabIndex = 1
        '
        'ColumnHeader1
        '
        ColumnHeader1.Image = Nothing
        ColumnHeader1.Text = "Nome"
        ColumnHeader1.Width = 320
        '
        'ColumnHeader2
        '
        ColumnHeader2.Image = Nothing
        ColumnHeader2.PreferedItemHeight = 40
        ColumnHeader2.Text = "Observações"
        ColumnHeader2.Type = Gizmox.WebGUI.Forms.ListViewColumnType.TextBox
        ColumnHeader2.Width = 345
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Label2)
        GroupBox2.Controls.Add(Label1)
        GroupBox2.Controls.Add(Me.dtpInicio)
        GroupBox2.Controls.Add(Me.dtpTermo)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Location = New System.Drawing.Point(4, 15)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(289, 78)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Datas"
        '
        'Label2
        '
        Label2.AutoSize = True
        Label2.CustomTemplate = "LegendasFonteECor"
        Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(14, 33)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(38, 13)
        Label2.TabIndex = 1
        Label2.Text = "De"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.CustomTemplate = "LegendasFonteECor"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(153, 33)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(38, 13)
        Label1.TabIndex = 1
        Label1.Text = "Até"
        '
        'dtpInicio
        '
        Me.dtpInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.White, System.Drawing.Color))
        Me.dtpInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.dtpInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.dtpInicio.CustomFormat = "dd-MM-yyyy"
        Me.dtpInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpInicio.ForeColor = System.Drawing.Color.DimGray
        Me.dtpInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.dtpInicio.Location = New System.Drawing.Point(37, 29)
        Me.dtpInicio.Name = "dtpInicio"
        Me.dtpInicio.Size = New System.Drawing.Size(92, 20)
        Me.dtpInicio.TabIndex = 0
        '
        'dtpTermo
        '
        Me.dtpTermo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.White, System.Drawing.Color))
        Me.dtpTermo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.dtpTermo.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.dtpTermo.CustomFormat = "dd-MM-yyyy"
        Me.dtpTermo.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpTermo.ForeColor = System.Drawing.Color.DimGray
        Me.dtpTermo.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.dtpTermo.Location = New System.Drawing.Point(180, 29)
        Me.dtpTermo.Name = "dtpTermo"
        Me.dtpTermo.Size = New System.Drawing.Size(92, 20)
        Me.dtpTermo.TabIndex = 1
        '
        'gbRecuperacaoFaltas
        '
        Me.gbRecuperacaoFaltas.Controls.Add(Me.rbtnNaoRF)
        Me.gbRecuperacaoFaltas.Controls.Add(Me.rbtnSimRF)
        Me.gbRecuperacaoFaltas.CustomTemplate = "TemporarioTitulo"
        Me.gbRecuperacaoFaltas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbRecuperacaoFaltas.Location = New System.Drawing.Point(296, 93)
        Me.gbRecuperacaoFaltas.Name = "gbRecuperacaoFaltas"
        Me.gbRecuperacaoFaltas.Size = New System.Drawing.Size(135, 56)
        Me.gbRecuperacaoFaltas.TabIndex = 4
        Me.gbRecuperacaoFaltas.TabStop = False
        Me.gbRecuperacaoFaltas.Text = "Recuperação de faltas"
        '
        'rbtnNaoRF
        '
        Me.rbtnNaoRF.Checked = True
        Me.rbtnNaoRF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNaoRF.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNaoRF.Location = New System.Drawing.Point(75, 21)
        Me.rbtnNaoRF.Name = "rbtnNaoRF"
        Me.rbtnNaoRF.Size = New System.Drawing.Size(53, 24)
        Me.rbtnNaoRF.TabIndex = 1
        Me.rbtnNaoRF.Text = "Não"
        '
        'rbtnSimRF
        '
        Me.rbtnSimRF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSimRF.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSimRF.Location = New System.Drawing.Point(16, 21)
        Me.rbtnSimRF.Name = "rbtnSimRF"
        Me.rbtnSimRF.Size = New System.Drawing.Size(53, 24)
        Me.rbtnSimRF.TabIndex = 0
        Me.rbtnSimRF.Text = "Sim"
        '
        'grpBoxFormato
        '
        Me.grpBoxFormato.Controls.Add(Me.rbtDoc)
        Me.grpBoxFormato.Controls.Add(Me.rbtPDF)
        Me.grpBoxFormato.CustomTemplate = "TemporarioTitulo"
        Me.grpBoxFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.grpBoxFormato.Location = New System.Drawing.Point(296, 15)
        Me.grpBoxFormato.Name = "grpBoxFormato"
        Me.grpBoxFormato.Size = New System.Drawing.Size(135, 78)
        Me.grpBoxFormato.TabIndex = 3
        Me.grpBoxFormato.TabStop = False
        Me.grpBoxFormato.Text = "Formato"
        '
        'rbtDoc
        '
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(72, 28)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(53, 24)
        Me.rbtDoc.TabIndex = 1
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.Empty, System.Drawing.Color))
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(13, 28)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(53, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'EB0281
        '
        Me.EB0281.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.EnablePreventFocusChange
        Me.EB0281.ButtonCustomTemplate = "Report"
        Me.EB0281.ButtonText = "EB028"
        Me.EB0281.ButtonToolTip = "Comunicação de Faltas"
        Me.EB0281.Location = New System.Drawing.Point(0, 1)
        Me.EB0281.Name = "EB0281"
        Me.EB0281.Size = New System.Drawing.Size(40, 25)
        Me.EB0281.TabIndex = 1
        Me.EB0281.Text = "ButtonReport"
        Me.EB0281.Visible = False
        '
        'JEscolheImpressaoComunicacaoDeFaltas
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.Blue, System.Drawing.Color))
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(CType(3, Short))
        Me.Controls.Add(Me.gbRecuperacaoFaltas)
        Me.Controls.Add(Panel2)
        Me.Controls.Add(GroupBox4)
        Me.Controls.Add(Me.grpBoxFormato)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(GroupBox1)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(739, 469)
        Me.Text = "OPÇÕES IMPRESSÃO / ANEXO"
        Panel2.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        Me.gbRecuperacaoFaltas.ResumeLayout(False)
        Me.grpBoxFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Friend WithEvents chkAll As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents btnApplyObs As Gizmox.WebGUI.Forms.Button
    Private WithEvents dtpTermo As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents dtpInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents chklsbFaltas As Gizmox.WebGUI.Forms.CheckedListBox
    Private WithEvents rbtnNaoRF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSimRF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents lvAlunos As ListView
    Private WithEvents ToolTip1 As ToolTip
    Private WithEvents grpBoxFormato As GroupBox
    Private WithEvents EB0281 As EB028
    Private WithEvents gbRecuperacaoFaltas As Gizmox.WebGUI.Forms.GroupBox
End Class
