<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP119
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
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkNovoAluno = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTurmas12 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTurmas11 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cmbAnoLetivo = New Gizmox.WebGUI.Forms.ComboBox()
        Me.chkTurmas10 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox3 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.DGCursos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtUsar = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtDisciplina = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtAno = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.DGCursos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(6, 12)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(59, 24)
        Label1.TabIndex = 3
        Label1.Text = "Ano letivo"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(564, 376)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkNovoAluno)
        Me.GroupBox1.Controls.Add(Me.chkTurmas12)
        Me.GroupBox1.Controls.Add(Me.chkTurmas11)
        Me.GroupBox1.Controls.Add(Label1)
        Me.GroupBox1.Controls.Add(Me.cmbAnoLetivo)
        Me.GroupBox1.Controls.Add(Me.chkTurmas10)
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(10, 5)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(579, 42)
        Me.GroupBox1.TabIndex = 8
        Me.GroupBox1.TabStop = False
        '
        'chkNovoAluno
        '
        Me.chkNovoAluno.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNovoAluno.CustomTemplate = "TemporarioCheckBox"
        Me.chkNovoAluno.ForeColor = System.Drawing.Color.Blue
        Me.chkNovoAluno.Location = New System.Drawing.Point(433, 12)
        Me.chkNovoAluno.Name = "chkNovoAluno"
        Me.chkNovoAluno.Size = New System.Drawing.Size(132, 24)
        Me.chkNovoAluno.TabIndex = 4
        Me.chkNovoAluno.Text = "1ª Matricula na escola"
        '
        'chkTurmas12
        '
        Me.chkTurmas12.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTurmas12.CustomTemplate = "TemporarioCheckBox"
        Me.chkTurmas12.ForeColor = System.Drawing.Color.Blue
        Me.chkTurmas12.Location = New System.Drawing.Point(323, 12)
        Me.chkTurmas12.Name = "chkTurmas12"
        Me.chkTurmas12.Size = New System.Drawing.Size(71, 24)
        Me.chkTurmas12.TabIndex = 3
        Me.chkTurmas12.Text = "12º Ano"
        '
        'chkTurmas11
        '
        Me.chkTurmas11.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTurmas11.CustomTemplate = "TemporarioCheckBox"
        Me.chkTurmas11.ForeColor = System.Drawing.Color.Blue
        Me.chkTurmas11.Location = New System.Drawing.Point(244, 12)
        Me.chkTurmas11.Name = "chkTurmas11"
        Me.chkTurmas11.Size = New System.Drawing.Size(71, 24)
        Me.chkTurmas11.TabIndex = 2
        Me.chkTurmas11.Text = "11º Ano"
        '
        'cmbAnoLetivo
        '
        Me.cmbAnoLetivo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbAnoLetivo.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbAnoLetivo.CustomTemplate = "TemporarioComboBox"
        Me.cmbAnoLetivo.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnoLetivo.ForeColor = System.Drawing.Color.DimGray
        Me.cmbAnoLetivo.Location = New System.Drawing.Point(68, 14)
        Me.cmbAnoLetivo.MaxDropDownItems = 12
        Me.cmbAnoLetivo.Name = "cmbAnoLetivo"
        Me.cmbAnoLetivo.Size = New System.Drawing.Size(92, 21)
        Me.cmbAnoLetivo.TabIndex = 0
        '
        'chkTurmas10
        '
        Me.chkTurmas10.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTurmas10.CustomTemplate = "TemporarioCheckBox"
        Me.chkTurmas10.ForeColor = System.Drawing.Color.Blue
        Me.chkTurmas10.Location = New System.Drawing.Point(166, 12)
        Me.chkTurmas10.Name = "chkTurmas10"
        Me.chkTurmas10.Size = New System.Drawing.Size(71, 24)
        Me.chkTurmas10.TabIndex = 1
        Me.chkTurmas10.Text = "10º Ano"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.DGCursos)
        Me.GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox3.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox3.Location = New System.Drawing.Point(10, 47)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(579, 321)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = " Cursos "
        '
        'DGCursos
        '
        Me.DGCursos.AllowDrag = False
        Me.DGCursos.AllowUserToAddRows = False
        Me.DGCursos.AllowUserToDeleteRows = False
        Me.DGCursos.AllowUserToResizeColumns = False
        Me.DGCursos.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGCursos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGCursos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGCursos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGCursos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGCursos.ColumnHeadersHeight = 26
        Me.DGCursos.ColumnHeadersVisible = False
        Me.DGCursos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtUsar, Me.dgtDisciplina, Me.dgtAno})
        Me.DGCursos.DisableNavigation = True
        Me.DGCursos.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.DGCursos.ItemsPerPage = 30
        Me.DGCursos.Location = New System.Drawing.Point(3, 17)
        Me.DGCursos.Name = "DGCursos"
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle3.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGCursos.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGCursos.RowHeadersVisible = False
        Me.DGCursos.RowHeadersWidth = 50
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGCursos.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGCursos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGCursos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGCursos.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DGCursos.Size = New System.Drawing.Size(573, 301)
        Me.DGCursos.TabIndex = 0
        Me.DGCursos.UseInternalPaging = False
        '
        'dgtUsar
        '
        Me.dgtUsar.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtUsar.Name = "dgtUsar"
        Me.dgtUsar.Width = 20
        '
        'dgtDisciplina
        '
        Me.dgtDisciplina.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle6.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 5, 0)
        Me.dgtDisciplina.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgtDisciplina.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtDisciplina.HeaderText = "Nome"
        Me.dgtDisciplina.Name = "dgtDisciplina"
        Me.dgtDisciplina.ReadOnly = True
        Me.dgtDisciplina.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtDisciplina.Width = 480
        '
        'dgtAno
        '
        Me.dgtAno.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtAno.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgtAno.HeaderText = "Ano"
        Me.dgtAno.Name = "dgtAno"
        Me.dgtAno.Width = 60
        '
        'JEscolherDadosP119
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(599, 410)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        CType(Me.DGCursos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents GroupBox3 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents DGCursos As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtUsar As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtDisciplina As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkTurmas10 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cmbAnoLetivo As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents chkTurmas12 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTurmas11 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents dgtAno As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkNovoAluno As Gizmox.WebGUI.Forms.CheckBox
End Class
