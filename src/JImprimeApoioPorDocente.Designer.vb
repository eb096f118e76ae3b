<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JImprimeApoioPorDocente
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
        Dim DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox5 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkBoxSelecionarTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.dgvDocentesComApoios = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtDisciplinas = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtchkImprimeDocente = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox5.SuspendLayout()
        CType(Me.dgvDocentesComApoios, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.btImprimir.Location = New System.Drawing.Point(373, 345)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 5
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.chkBoxSelecionarTodos)
        Me.GroupBox5.Controls.Add(Me.dgvDocentesComApoios)
        Me.GroupBox5.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox5.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox5.Location = New System.Drawing.Point(12, 9)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(389, 320)
        Me.GroupBox5.TabIndex = 9
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Selecione o(s) docente(s)"
        '
        'chkBoxSelecionarTodos
        '
        Me.chkBoxSelecionarTodos.Location = New System.Drawing.Point(342, 19)
        Me.chkBoxSelecionarTodos.Name = "chkBoxSelecionarTodos"
        Me.chkBoxSelecionarTodos.Size = New System.Drawing.Size(16, 20)
        Me.chkBoxSelecionarTodos.TabIndex = 1
        Me.chkBoxSelecionarTodos.Text = "CheckBox1"
        '
        'dgvDocentesComApoios
        '
        Me.dgvDocentesComApoios.AllowDrag = False
        Me.dgvDocentesComApoios.AllowUserToAddRows = False
        Me.dgvDocentesComApoios.AllowUserToDeleteRows = False
        Me.dgvDocentesComApoios.AllowUserToResizeColumns = False
        Me.dgvDocentesComApoios.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvDocentesComApoios.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgvDocentesComApoios.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.dgvDocentesComApoios.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.dgvDocentesComApoios.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.dgvDocentesComApoios.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.dgvDocentesComApoios.ColumnHeadersHeight = 26
        Me.dgvDocentesComApoios.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtDisciplinas, Me.dgtchkImprimeDocente, DataGridViewTextBoxColumn1})
        Me.dgvDocentesComApoios.CustomTemplate = "TemporarioNovoStyle"
        Me.dgvDocentesComApoios.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.dgvDocentesComApoios.EditMode = Gizmox.WebGUI.Forms.DataGridViewEditMode.EditOnEnter
        Me.dgvDocentesComApoios.Location = New System.Drawing.Point(3, 17)
        Me.dgvDocentesComApoios.MultiSelect = False
        Me.dgvDocentesComApoios.Name = "dgvDocentesComApoios"
        Me.dgvDocentesComApoios.RowHeadersVisible = False
        Me.dgvDocentesComApoios.RowHeadersWidth = 50
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvDocentesComApoios.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgvDocentesComApoios.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvDocentesComApoios.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.dgvDocentesComApoios.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvDocentesComApoios.Size = New System.Drawing.Size(383, 300)
        Me.dgvDocentesComApoios.TabIndex = 0
        Me.dgvDocentesComApoios.UseInternalPaging = False
        '
        'dgtDisciplinas
        '
        Me.dgtDisciplinas.DataPropertyName = "NomeExtenso"
        Me.dgtDisciplinas.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtDisciplinas.HeaderText = "Docentes"
        Me.dgtDisciplinas.Name = "dgtDisciplinas"
        Me.dgtDisciplinas.ReadOnly = True
        Me.dgtDisciplinas.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtDisciplinas.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtDisciplinas.Width = 318
        '
        'dgtchkImprimeDocente
        '
        Me.dgtchkImprimeDocente.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtchkImprimeDocente.HeaderText = " "
        Me.dgtchkImprimeDocente.Name = "dgtchkImprimeDocente"
        Me.dgtchkImprimeDocente.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtchkImprimeDocente.Width = 45
        '
        'JImprimeApoioPorDocente
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.GroupBox5)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(413, 384)
        Me.Text = "OPÇÃO DE IMPRESSÃO"
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.dgvDocentesComApoios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents GroupBox5 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents dgvDocentesComApoios As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtDisciplinas As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtchkImprimeDocente As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents chkBoxSelecionarTodos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
