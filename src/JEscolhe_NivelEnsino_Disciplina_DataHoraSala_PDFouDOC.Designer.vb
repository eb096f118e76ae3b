<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_NivelEnsino_Disciplina_DataHoraSala_PDFouDOC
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
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim gbData As Gizmox.WebGUI.Forms.GroupBox
        Dim gbNivel As Gizmox.WebGUI.Forms.GroupBox
        Dim gbDisciplina As Gizmox.WebGUI.Forms.GroupBox
        Dim gbEscola As Gizmox.WebGUI.Forms.GroupBox
        Dim gbFase As Gizmox.WebGUI.Forms.GroupBox
        Me.cmbSala = New Gizmox.WebGUI.Forms.ComboBox()
        Me.mtxtHora = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.dtpData = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.cmbNivel = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbDisciplina = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbFase = New Gizmox.WebGUI.Forms.ComboBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.DGAlunos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtSala = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtchkSel = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btEditarEscola = New Gizmox.WebGUI.Forms.Button()
        DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        gbData = New Gizmox.WebGUI.Forms.GroupBox()
        gbNivel = New Gizmox.WebGUI.Forms.GroupBox()
        gbDisciplina = New Gizmox.WebGUI.Forms.GroupBox()
        gbEscola = New Gizmox.WebGUI.Forms.GroupBox()
        gbFase = New Gizmox.WebGUI.Forms.GroupBox()
        gbData.SuspendLayout()
        gbNivel.SuspendLayout()
        gbDisciplina.SuspendLayout()
        gbEscola.SuspendLayout()
        gbFase.SuspendLayout()
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewTextBoxColumn1.HeaderText = " "
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        DataGridViewTextBoxColumn1.ReadOnly = True
        DataGridViewTextBoxColumn1.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        DataGridViewTextBoxColumn1.Width = 20
        '
        'gbData
        '
        gbData.Controls.Add(Me.cmbSala)
        gbData.Controls.Add(Me.mtxtHora)
        gbData.Controls.Add(Me.dtpData)
        gbData.CustomTemplate = "TemporarioTitulo"
        gbData.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbData.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbData.ForeColor = System.Drawing.Color.Blue
        gbData.Location = New System.Drawing.Point(9, 5)
        gbData.Name = "gbData"
        gbData.Size = New System.Drawing.Size(313, 50)
        gbData.TabIndex = 1
        gbData.TabStop = False
        gbData.Text = "Data"
        '
        'cmbSala
        '
        Me.cmbSala.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbSala.CustomTemplate = "TemporarioComboBox"
        Me.cmbSala.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbSala.ForeColor = System.Drawing.Color.DimGray
        Me.cmbSala.FormattingEnabled = True
        Me.cmbSala.Location = New System.Drawing.Point(201, 18)
        Me.cmbSala.Name = "cmbSala"
        Me.cmbSala.Size = New System.Drawing.Size(94, 21)
        Me.cmbSala.TabIndex = 4
        '
        'mtxtHora
        '
        Me.mtxtHora.Size = New System.Drawing.Size(50, 20)
        Me.mtxtHora.CustomStyle = "Masked"
        Me.mtxtHora.CustomTemplate = "MaskedTextBoxHora"
        Me.mtxtHora.Location = New System.Drawing.Point(131, 18)
        Me.mtxtHora.Name = "mtxtHora"
        Me.mtxtHora.TabIndex = 3
        '
        'dtpData
        '
        Me.dtpData.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpData.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.dtpData.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.dtpData.CustomFormat = "dd-MM-yyyy"
        Me.dtpData.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpData.ForeColor = System.Drawing.Color.DimGray
        Me.dtpData.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.dtpData.Location = New System.Drawing.Point(19, 18)
        Me.dtpData.Name = "dtpData"
        Me.dtpData.Size = New System.Drawing.Size(92, 20)
        Me.dtpData.TabIndex = 2
        '
        'gbNivel
        '
        gbNivel.Controls.Add(Me.cmbNivel)
        gbNivel.CustomTemplate = "TemporarioTitulo"
        gbNivel.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbNivel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbNivel.ForeColor = System.Drawing.Color.Blue
        gbNivel.Location = New System.Drawing.Point(9, 55)
        gbNivel.Name = "gbNivel"
        gbNivel.Size = New System.Drawing.Size(313, 50)
        gbNivel.TabIndex = 5
        gbNivel.TabStop = False
        gbNivel.Text = "Nível de ensino"
        '
        'cmbNivel
        '
        Me.cmbNivel.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbNivel.CustomTemplate = "TemporarioComboBox"
        Me.cmbNivel.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbNivel.ForeColor = System.Drawing.Color.DimGray
        Me.cmbNivel.FormattingEnabled = True
        Me.cmbNivel.Location = New System.Drawing.Point(19, 19)
        Me.cmbNivel.Name = "cmbNivel"
        Me.cmbNivel.Size = New System.Drawing.Size(276, 21)
        Me.cmbNivel.TabIndex = 6
        '
        'gbDisciplina
        '
        gbDisciplina.Controls.Add(Me.cmbDisciplina)
        gbDisciplina.CustomTemplate = "TemporarioTitulo"
        gbDisciplina.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbDisciplina.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbDisciplina.ForeColor = System.Drawing.Color.Blue
        gbDisciplina.Location = New System.Drawing.Point(9, 105)
        gbDisciplina.Name = "gbDisciplina"
        gbDisciplina.Size = New System.Drawing.Size(313, 50)
        gbDisciplina.TabIndex = 5
        gbDisciplina.TabStop = False
        gbDisciplina.Text = "Disciplina"
        '
        'cmbDisciplina
        '
        Me.cmbDisciplina.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDisciplina.CustomTemplate = "TemporarioComboBox"
        Me.cmbDisciplina.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisciplina.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDisciplina.FormattingEnabled = True
        Me.cmbDisciplina.Location = New System.Drawing.Point(19, 19)
        Me.cmbDisciplina.Name = "cmbDisciplina"
        Me.cmbDisciplina.Size = New System.Drawing.Size(276, 21)
        Me.cmbDisciplina.TabIndex = 6
        '
        'gbEscola
        '
        gbEscola.Controls.Add(Me.btEditarEscola)
        gbEscola.Controls.Add(Me.cmbEscola)
        gbEscola.CustomTemplate = "TemporarioTitulo"
        gbEscola.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbEscola.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbEscola.ForeColor = System.Drawing.Color.Blue
        gbEscola.Location = New System.Drawing.Point(9, 205)
        gbEscola.Name = "gbEscola"
        gbEscola.Size = New System.Drawing.Size(313, 50)
        gbEscola.TabIndex = 5
        gbEscola.TabStop = False
        gbEscola.Text = "Escola"
        '
        'cmbEscola
        '
        Me.cmbEscola.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.DropDownWidth = 275
        Me.cmbEscola.ForeColor = System.Drawing.Color.DimGray
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(19, 19)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(245, 21)
        Me.cmbEscola.TabIndex = 6
        '
        'gbFase
        '
        gbFase.Controls.Add(Me.cmbFase)
        gbFase.CustomTemplate = "TemporarioTitulo"
        gbFase.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbFase.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbFase.ForeColor = System.Drawing.Color.Blue
        gbFase.Location = New System.Drawing.Point(9, 155)
        gbFase.Name = "gbFase"
        gbFase.Size = New System.Drawing.Size(313, 50)
        gbFase.TabIndex = 5
        gbFase.TabStop = False
        gbFase.Text = "Fase"
        '
        'cmbFase
        '
        Me.cmbFase.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbFase.CustomTemplate = "TemporarioComboBox"
        Me.cmbFase.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbFase.ForeColor = System.Drawing.Color.DimGray
        Me.cmbFase.FormattingEnabled = True
        Me.cmbFase.Location = New System.Drawing.Point(19, 19)
        Me.cmbFase.Name = "cmbFase"
        Me.cmbFase.Size = New System.Drawing.Size(276, 21)
        Me.cmbFase.TabIndex = 6
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(295, 487)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'DGAlunos
        '
        Me.DGAlunos.AllowDrag = False
        Me.DGAlunos.AllowUserToAddRows = False
        Me.DGAlunos.AllowUserToDeleteRows = False
        Me.DGAlunos.AllowUserToResizeColumns = False
        Me.DGAlunos.AllowUserToResizeRows = False
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGAlunos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGAlunos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGAlunos.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle5.Padding = New Gizmox.WebGUI.Forms.Padding(15, 0, 0, 0)
        DataGridViewCellStyle5.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGAlunos.ColumnHeadersHeight = 26
        Me.DGAlunos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNome, Me.dgtSala, Me.dgtchkSel, DataGridViewTextBoxColumn1})
        Me.DGAlunos.CustomTemplate = "TemporarioNovoStyle"
        Me.DGAlunos.Location = New System.Drawing.Point(9, 265)
        Me.DGAlunos.Name = "DGAlunos"
        Me.DGAlunos.RowHeadersVisible = False
        Me.DGAlunos.RowHeadersWidth = 50
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DGAlunos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGAlunos.Size = New System.Drawing.Size(311, 148)
        Me.DGAlunos.TabIndex = 0
        Me.DGAlunos.UseInternalPaging = False
        '
        'dgtNome
        '
        Me.dgtNome.DataPropertyName = "Nome"
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        Me.dgtNome.Width = 190
        '
        'dgtSala
        '
        Me.dgtSala.DataPropertyName = "Sala"
        Me.dgtSala.HeaderText = "Sala"
        Me.dgtSala.Name = "dgtSala"
        Me.dgtSala.ReadOnly = True
        Me.dgtSala.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtSala.Width = 75
        '
        'dgtchkSel
        '
        Me.dgtchkSel.DataPropertyName = "Sel"
        Me.dgtchkSel.HeaderText = " "
        Me.dgtchkSel.Name = "dgtchkSel"
        Me.dgtchkSel.Width = 25
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 19)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 8
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtDoc
        '
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(176, 19)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 9
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(7, 420)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 50)
        Me.gbFormato.TabIndex = 7
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'btEditarEscola
        '
        Me.btEditarEscola.CustomTemplate = "BtLetraE"
        Me.btEditarEscola.Location = New System.Drawing.Point(270, 17)
        Me.btEditarEscola.Name = "btEditarEscola"
        Me.btEditarEscola.Size = New System.Drawing.Size(25, 25)
        Me.btEditarEscola.TabIndex = 12
        Me.btEditarEscola.Text = "E"
        Me.ToolTip1.SetToolTip(Me.btEditarEscola, "Editar informação da escola")
        '
        'JEscolhe_NivelEnsino_Disciplina_DataHoraSala_PDFouDOC
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(gbFase)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(gbEscola)
        Me.Controls.Add(gbDisciplina)
        Me.Controls.Add(gbNivel)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(gbData)
        Me.Controls.Add(Me.DGAlunos)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(333, 521)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        gbData.ResumeLayout(False)
        gbNivel.ResumeLayout(False)
        gbDisciplina.ResumeLayout(False)
        gbEscola.ResumeLayout(False)
        gbFase.ResumeLayout(False)
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents DGAlunos As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtSala As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtchkSel As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents cmbSala As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents mtxtHora As Gizmox.WebGUI.Forms.MaskedTextBox
    Private WithEvents dtpData As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents cmbNivel As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents cmbDisciplina As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents cmbEscola As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents cmbFase As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents btEditarEscola As Gizmox.WebGUI.Forms.Button
End Class
