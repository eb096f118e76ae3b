<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC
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
        Dim DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle13 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox3 As Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.cmbSala = New Gizmox.WebGUI.Forms.ComboBox()
        Me.mtxtHora = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.dtpData = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.cmbAno = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbDisciplina = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.DGAlunos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtSala = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtchkSel = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox3 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox4 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox4.SuspendLayout()
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewTextBoxColumn1.DefaultCellStyle = DataGridViewCellStyle13
        DataGridViewTextBoxColumn1.HeaderText = " "
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        DataGridViewTextBoxColumn1.ReadOnly = True
        DataGridViewTextBoxColumn1.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        DataGridViewTextBoxColumn1.Width = 20
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.cmbSala)
        GroupBox2.Controls.Add(Me.mtxtHora)
        GroupBox2.Controls.Add(Me.dtpData)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(9, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 50)
        GroupBox2.TabIndex = 1
        GroupBox2.TabStop = False
        GroupBox2.Text = "Data"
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
        Me.mtxtHora.Location = New System.Drawing.Point(117, 18)
        Me.mtxtHora.Name = "mtxtHora"
        Me.mtxtHora.Size = New System.Drawing.Size(76, 20)
        Me.mtxtHora.TabIndex = 3
        Me.mtxtHora.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Center
        '
        'dtpData
        '
        Me.dtpData.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpData.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Underline
        Me.dtpData.CustomFormat = "dd-MM-yyyy"
        Me.dtpData.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpData.ForeColor = System.Drawing.Color.DimGray
        Me.dtpData.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.dtpData.Location = New System.Drawing.Point(19, 18)
        Me.dtpData.Name = "dtpData"
        Me.dtpData.Size = New System.Drawing.Size(92, 20)
        Me.dtpData.TabIndex = 2
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.cmbAno)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(9, 55)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(313, 50)
        GroupBox1.TabIndex = 5
        GroupBox1.TabStop = False
        GroupBox1.Text = "Ano"
        '
        'cmbAno
        '
        Me.cmbAno.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbAno.CustomTemplate = "TemporarioComboBox"
        Me.cmbAno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAno.ForeColor = System.Drawing.Color.DimGray
        Me.cmbAno.FormattingEnabled = True
        Me.cmbAno.Location = New System.Drawing.Point(19, 19)
        Me.cmbAno.Name = "cmbAno"
        Me.cmbAno.Size = New System.Drawing.Size(276, 21)
        Me.cmbAno.TabIndex = 6
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(Me.cmbDisciplina)
        GroupBox3.CustomTemplate = "TemporarioTitulo"
        GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox3.ForeColor = System.Drawing.Color.Blue
        GroupBox3.Location = New System.Drawing.Point(9, 105)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New System.Drawing.Size(313, 50)
        GroupBox3.TabIndex = 5
        GroupBox3.TabStop = False
        GroupBox3.Text = "Disciplina"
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
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.cmbEscola)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(9, 155)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(313, 50)
        GroupBox4.TabIndex = 5
        GroupBox4.TabStop = False
        GroupBox4.Text = "Escola"
        '
        'cmbEscola
        '
        Me.cmbEscola.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.ForeColor = System.Drawing.Color.DimGray
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(19, 19)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(276, 21)
        Me.cmbEscola.TabIndex = 6
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(295, 437)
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
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DGAlunos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGAlunos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DGAlunos.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle7.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle7.Padding = New Gizmox.WebGUI.Forms.Padding(15, 0, 0, 0)
        DataGridViewCellStyle7.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DGAlunos.ColumnHeadersHeight = 26
        Me.DGAlunos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNome, Me.dgtSala, Me.dgtchkSel, DataGridViewTextBoxColumn1})
        Me.DGAlunos.CustomTemplate = "TemporarioNovoStyle"
        Me.DGAlunos.Location = New System.Drawing.Point(9, 215)
        Me.DGAlunos.Name = "DGAlunos"
        Me.DGAlunos.RowHeadersVisible = False
        Me.DGAlunos.RowHeadersWidth = 50
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.RowsDefaultCellStyle = DataGridViewCellStyle8
        Me.DGAlunos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGAlunos.Size = New System.Drawing.Size(311, 148)
        Me.DGAlunos.TabIndex = 0
        Me.DGAlunos.UseInternalPaging = False
        '
        'dgtNome
        '
        Me.dgtNome.DataPropertyName = "Nome"
        Me.dgtNome.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        Me.dgtNome.Width = 190
        '
        'dgtSala
        '
        Me.dgtSala.DataPropertyName = "Sala"
        Me.dgtSala.DefaultCellStyle = DataGridViewCellStyle10
        Me.dgtSala.HeaderText = "Sala"
        Me.dgtSala.Name = "dgtSala"
        Me.dgtSala.ReadOnly = True
        Me.dgtSala.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtSala.Width = 75
        '
        'dgtchkSel
        '
        Me.dgtchkSel.DataPropertyName = "Sel"
        DataGridViewCellStyle11.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle11.NullValue = False
        Me.dgtchkSel.DefaultCellStyle = DataGridViewCellStyle11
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
        Me.gbFormato.Location = New System.Drawing.Point(7, 370)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 50)
        Me.gbFormato.TabIndex = 7
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'JEscolhe_Ano_Disciplina_DataHoraSala_PDFouDOC
        '
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(GroupBox4)
        Me.Controls.Add(GroupBox3)
        Me.Controls.Add(GroupBox1)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(Me.DGAlunos)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(333, 471)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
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
    Private WithEvents cmbAno As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents cmbDisciplina As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents cmbEscola As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
