<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_AlunosEscolhaMultipla
    Inherits Gizmox.WebGUI.Forms.UserControl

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
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView
        Me.colSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
        Me.colDescr = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox1.SuspendLayout()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.dg)
        GroupBox1.Controls.Add(Me.chkTodos)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(5, 5)
        GroupBox1.Name = "GroupBox2"
        GroupBox1.Size = New System.Drawing.Size(318, 227)
        GroupBox1.TabIndex = 3
        GroupBox1.TabStop = False
        GroupBox1.Text = "Alunos"
        '
        'chkTodos
        '
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.Location = New System.Drawing.Point(8, 18)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Padding = New Gizmox.WebGUI.Forms.Padding(8, 0, 0, 0)
        Me.chkTodos.Size = New System.Drawing.Size(300, 24)
        Me.chkTodos.TabIndex = 1
        Me.chkTodos.Text = "Selecionar todos"
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.ColumnHeadersVisible = False
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colSelect, Me.colDescr})
        Me.dg.CustomTemplate = "TemporarioNovoStyle NoGridLines"
        Me.dg.Location = New System.Drawing.Point(8, 42)
        Me.dg.Name = "dg"
        Me.dg.RowHeadersVisible = False
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(297, 112)
        Me.dg.TabIndex = 1
        '
        'colSelect
        '
        Me.colSelect.HeaderText = " "
        Me.colSelect.Name = "colSelect"
        Me.colSelect.Width = 28
        '
        'colDescr
        '
        Me.colDescr.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescr.HeaderText = " "
        Me.colDescr.Name = "colDescr"
        Me.colDescr.ReadOnly = True
        '
        'PreImpressao_AlunosEscolhaMultipla
        '
        Me.Controls.Add(GroupBox1)
        Me.DockPadding.All = 5
        Me.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(328, 175)
        GroupBox1.ResumeLayout(False)
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescr As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn

End Class
