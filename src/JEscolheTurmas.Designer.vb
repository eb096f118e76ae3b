Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolheTurmas
    Inherits FormBase

    'Descartar substituições do formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox5 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkBoxSelecionarTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.dgvTurmasComApoios = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtDisciplinas = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtchkImprimeTurma = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.cbxAnos = New Gizmox.WebGUI.Forms.ComboBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox5.SuspendLayout()
        CType(Me.dgvTurmasComApoios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn1
        '
        DataGridViewTextBoxColumn1.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewTextBoxColumn1.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn1.HeaderText = " "
        DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        DataGridViewTextBoxColumn1.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn1.Width = 18
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(210, 325)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(23, 25)
        Me.btImprimir.TabIndex = 5
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkBoxSelecionarTodos)
        Me.GroupBox5.Controls.Add(Me.dgvTurmasComApoios)
        Me.GroupBox5.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox5.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox5.Location = New System.Drawing.Point(12, 72)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(224, 243)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Selecione a(s) turma(s)"
        '
        'chkBoxSelecionarTodos
        '
        Me.chkBoxSelecionarTodos.Location = New System.Drawing.Point(174, 20)
        Me.chkBoxSelecionarTodos.Name = "chkBoxSelecionarTodos"
        Me.chkBoxSelecionarTodos.Size = New System.Drawing.Size(16, 20)
        Me.chkBoxSelecionarTodos.TabIndex = 1
        Me.chkBoxSelecionarTodos.Text = "CheckBox1"
        '
        'dgvTurmasComApoios
        '
        Me.dgvTurmasComApoios.AllowDrag = False
        Me.dgvTurmasComApoios.AllowUserToAddRows = False
        Me.dgvTurmasComApoios.AllowUserToDeleteRows = False
        Me.dgvTurmasComApoios.AllowUserToResizeColumns = False
        Me.dgvTurmasComApoios.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvTurmasComApoios.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvTurmasComApoios.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.dgvTurmasComApoios.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.dgvTurmasComApoios.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.dgvTurmasComApoios.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvTurmasComApoios.ColumnHeadersHeight = 26
        Me.dgvTurmasComApoios.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtDisciplinas, Me.dgtchkImprimeTurma, DataGridViewTextBoxColumn1})
        Me.dgvTurmasComApoios.CustomTemplate = "TemporarioNovoStyle"
        Me.dgvTurmasComApoios.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.dgvTurmasComApoios.EditMode = Gizmox.WebGUI.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvTurmasComApoios.Location = New System.Drawing.Point(3, 17)
        Me.dgvTurmasComApoios.MultiSelect = False
        Me.dgvTurmasComApoios.Name = "dgvTurmasComApoios"
        Me.dgvTurmasComApoios.RowHeadersVisible = False
        Me.dgvTurmasComApoios.RowHeadersWidth = 50
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvTurmasComApoios.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvTurmasComApoios.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvTurmasComApoios.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.dgvTurmasComApoios.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvTurmasComApoios.Size = New System.Drawing.Size(218, 223)
        Me.dgvTurmasComApoios.TabIndex = 0
        Me.dgvTurmasComApoios.UseInternalPaging = False
        '
        'dgtDisciplinas
        '
        Me.dgtDisciplinas.DataPropertyName = "NomeExtenso"
        Me.dgtDisciplinas.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtDisciplinas.HeaderText = "Turmas"
        Me.dgtDisciplinas.Name = "dgtDisciplinas"
        Me.dgtDisciplinas.ReadOnly = True
        Me.dgtDisciplinas.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtDisciplinas.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtDisciplinas.Width = 150
        '
        'dgtchkImprimeTurma
        '
        Me.dgtchkImprimeTurma.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtchkImprimeTurma.HeaderText = " "
        Me.dgtchkImprimeTurma.Name = "dgtchkImprimeTurma"
        Me.dgtchkImprimeTurma.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtchkImprimeTurma.Width = 45
        '
        'cbxAnos
        '
        Me.cbxAnos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.cbxAnos.CustomTemplate = "TemporarioComboBox"
        Me.cbxAnos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxAnos.FormattingEnabled = True
        Me.cbxAnos.Location = New System.Drawing.Point(8, 17)
        Me.cbxAnos.Name = "cbxAnos"
        Me.cbxAnos.Size = New System.Drawing.Size(203, 21)
        Me.cbxAnos.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.GroupBox1.Controls.Add(Me.cbxAnos)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(15, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(221, 52)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selecione o Ano"
        '
        'JEscolheTurmas
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox5)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(250, 359)
        Me.Text = "OPÇÃO DE IMPRESSÃO"
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.dgvTurmasComApoios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents GroupBox5 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents dgvTurmasComApoios As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtDisciplinas As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtchkImprimeTurma As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents chkBoxSelecionarTodos As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents cbxAnos As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
