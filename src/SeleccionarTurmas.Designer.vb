Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SeleccionarTurmas
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim pnlContainer As Gizmox.WebGUI.Forms.Panel
        Dim dataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim dataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.gbTurmas = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkBoxSelecionarTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.dgvTurmas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgcAno = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgcTurma = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtchkImprimeTurma = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.gbAnos = New Gizmox.WebGUI.Forms.GroupBox()
        Me.cbxAnos = New Gizmox.WebGUI.Forms.ComboBox()
        Me.gbEscolas = New Gizmox.WebGUI.Forms.GroupBox()
        Me.cbxEscolas = New Gizmox.WebGUI.Forms.ComboBox()
        pnlContainer = New Gizmox.WebGUI.Forms.Panel()
        pnlContainer.SuspendLayout()
        Me.gbTurmas.SuspendLayout()
        CType(Me.dgvTurmas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbAnos.SuspendLayout()
        Me.gbEscolas.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlContainer
        '
        pnlContainer.Controls.Add(Me.gbTurmas)
        pnlContainer.Controls.Add(Me.gbAnos)
        pnlContainer.Controls.Add(Me.gbEscolas)
        pnlContainer.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        pnlContainer.Location = New System.Drawing.Point(0, 0)
        pnlContainer.Name = "pnlContainer"
        pnlContainer.Size = New System.Drawing.Size(272, 320)
        pnlContainer.TabIndex = 0
        '
        'gbTurmas
        '
        Me.gbTurmas.Controls.Add(Me.chkBoxSelecionarTodos)
        Me.gbTurmas.Controls.Add(Me.dgvTurmas)
        Me.gbTurmas.CustomTemplate = "TemporarioTitulo"
        Me.gbTurmas.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.gbTurmas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbTurmas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbTurmas.ForeColor = System.Drawing.Color.Blue
        Me.gbTurmas.Location = New System.Drawing.Point(0, 104)
        Me.gbTurmas.MinimumSize = New System.Drawing.Size(250, 100)
        Me.gbTurmas.Name = "gbTurmas"
        Me.gbTurmas.Size = New System.Drawing.Size(272, 216)
        Me.gbTurmas.TabIndex = 2
        Me.gbTurmas.TabStop = False
        Me.gbTurmas.Text = "Selecionar turma(s)"
        '
        'chkBoxSelecionarTodos
        '
        Me.chkBoxSelecionarTodos.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.chkBoxSelecionarTodos.Location = New System.Drawing.Point(250, 20)
        Me.chkBoxSelecionarTodos.Name = "chkBoxSelecionarTodos"
        Me.chkBoxSelecionarTodos.Size = New System.Drawing.Size(16, 20)
        Me.chkBoxSelecionarTodos.TabIndex = 1
        Me.chkBoxSelecionarTodos.Text = "CheckBox1"
        '
        'dgvTurmas
        '
        Me.dgvTurmas.AllowDrag = False
        Me.dgvTurmas.AllowUserToAddRows = False
        Me.dgvTurmas.AllowUserToDeleteRows = False
        Me.dgvTurmas.AllowUserToResizeColumns = False
        Me.dgvTurmas.AllowUserToResizeRows = False
        dataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvTurmas.AlternatingRowsDefaultCellStyle = dataGridViewCellStyle1
        Me.dgvTurmas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.dgvTurmas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.dgvTurmas.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        dataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        dataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        dataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.dgvTurmas.ColumnHeadersDefaultCellStyle = dataGridViewCellStyle2
        Me.dgvTurmas.ColumnHeadersHeight = 26
        Me.dgvTurmas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgcAno, Me.dgcTurma, Me.dgtchkImprimeTurma})
        Me.dgvTurmas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgvTurmas.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.dgvTurmas.EditMode = Gizmox.WebGUI.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvTurmas.Location = New System.Drawing.Point(3, 17)
        Me.dgvTurmas.MultiSelect = False
        Me.dgvTurmas.Name = "dgvTurmas"
        Me.dgvTurmas.RowHeadersVisible = False
        Me.dgvTurmas.RowHeadersWidth = 50
        dataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        dataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvTurmas.RowsDefaultCellStyle = dataGridViewCellStyle3
        Me.dgvTurmas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvTurmas.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.dgvTurmas.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTurmas.Size = New System.Drawing.Size(266, 196)
        Me.dgvTurmas.TabIndex = 0
        Me.dgvTurmas.UseInternalPaging = False
        '
        'dgcAno
        '
        Me.dgcAno.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgcAno.HeaderText = "Ano"
        Me.dgcAno.Name = "dgcAno"
        Me.dgcAno.ReadOnly = True
        Me.dgcAno.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgcAno.Width = 70
        '
        'dgcTurma
        '
        Me.dgcTurma.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgcTurma.DataPropertyName = "NomeExtenso"
        Me.dgcTurma.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgcTurma.HeaderText = "Turma"
        Me.dgcTurma.Name = "dgcTurma"
        Me.dgcTurma.ReadOnly = True
        Me.dgcTurma.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgcTurma.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgtchkImprimeTurma
        '
        Me.dgtchkImprimeTurma.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtchkImprimeTurma.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtchkImprimeTurma.HeaderText = " "
        Me.dgtchkImprimeTurma.Name = "dgtchkImprimeTurma"
        Me.dgtchkImprimeTurma.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtchkImprimeTurma.Width = 45
        '
        'gbAnos
        '
        Me.gbAnos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.gbAnos.Controls.Add(Me.cbxAnos)
        Me.gbAnos.CustomTemplate = "TemporarioTitulo"
        Me.gbAnos.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.gbAnos.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbAnos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAnos.Location = New System.Drawing.Point(0, 52)
        Me.gbAnos.MinimumSize = New System.Drawing.Size(250, 52)
        Me.gbAnos.Name = "gbAnos"
        Me.gbAnos.Size = New System.Drawing.Size(272, 52)
        Me.gbAnos.TabIndex = 1
        Me.gbAnos.TabStop = False
        Me.gbAnos.Text = "Selecionar ano"
        '
        'cbxAnos
        '
        Me.cbxAnos.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cbxAnos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.cbxAnos.CustomTemplate = "TemporarioComboBox"
        Me.cbxAnos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxAnos.FormattingEnabled = True
        Me.cbxAnos.Location = New System.Drawing.Point(8, 17)
        Me.cbxAnos.MinimumSize = New System.Drawing.Size(236, 21)
        Me.cbxAnos.Name = "cbxAnos"
        Me.cbxAnos.Size = New System.Drawing.Size(258, 21)
        Me.cbxAnos.TabIndex = 0
        '
        'gbEscolas
        '
        Me.gbEscolas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.gbEscolas.Controls.Add(Me.cbxEscolas)
        Me.gbEscolas.CustomTemplate = "TemporarioTitulo"
        Me.gbEscolas.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.gbEscolas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbEscolas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbEscolas.Location = New System.Drawing.Point(0, 0)
        Me.gbEscolas.MinimumSize = New System.Drawing.Size(250, 52)
        Me.gbEscolas.Name = "gbEscolas"
        Me.gbEscolas.Size = New System.Drawing.Size(272, 52)
        Me.gbEscolas.TabIndex = 0
        Me.gbEscolas.TabStop = False
        Me.gbEscolas.Text = "Selecionar escola"
        '
        'cbxEscolas
        '
        Me.cbxEscolas.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cbxEscolas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.cbxEscolas.CustomTemplate = "TemporarioComboBox"
        Me.cbxEscolas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxEscolas.FormattingEnabled = True
        Me.cbxEscolas.Location = New System.Drawing.Point(8, 17)
        Me.cbxEscolas.MinimumSize = New System.Drawing.Size(236, 21)
        Me.cbxEscolas.Name = "cbxEscolas"
        Me.cbxEscolas.Size = New System.Drawing.Size(258, 21)
        Me.cbxEscolas.TabIndex = 0
        '
        'SeleccionarTurmas
        '
        Me.Controls.Add(pnlContainer)
        Me.Size = New System.Drawing.Size(272, 320)
        pnlContainer.ResumeLayout(False)
        Me.gbTurmas.ResumeLayout(False)
        CType(Me.dgvTurmas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbAnos.ResumeLayout(False)
        Me.gbEscolas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gbTurmas As GroupBox
    Private WithEvents chkBoxSelecionarTodos As CheckBox
    Private WithEvents dgvTurmas As DataGridView
    Private WithEvents dgcTurma As DataGridViewTextBoxColumn
    Private WithEvents dgtchkImprimeTurma As DataGridViewCheckBoxColumn
    Private WithEvents gbEscolas As GroupBox
    Private WithEvents cbxEscolas As ComboBox
    Private WithEvents gbAnos As GroupBox
    Private WithEvents cbxAnos As ComboBox
    Private WithEvents dgcAno As DataGridViewTextBoxColumn
End Class
