<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_Perfis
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
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.CheckBox1 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DGConfig = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtPerfil = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgvSelectAll = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.gbFormato.SuspendLayout()
        CType(Me.DGConfig, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.CheckBox1)
        Me.gbFormato.Controls.Add(Me.DGConfig)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(5, 5)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(303, 261)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Perfis"
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(256, 24)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(29, 17)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = " "
        '
        'DGConfig
        '
        Me.DGConfig.AllowDrag = False
        Me.DGConfig.AllowUserToAddRows = False
        Me.DGConfig.AllowUserToDeleteRows = False
        Me.DGConfig.AllowUserToResizeColumns = False
        Me.DGConfig.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGConfig.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGConfig.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGConfig.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGConfig.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGConfig.ColumnHeadersHeight = 26
        Me.DGConfig.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtPerfil, Me.dgvSelectAll, Me.DataGridViewTextBoxColumn1})
        Me.DGConfig.CustomTemplate = "TemporarioNovoStyle"
        Me.DGConfig.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.DGConfig.ItemsPerPage = 21
        Me.DGConfig.Location = New System.Drawing.Point(3, 17)
        Me.DGConfig.Name = "DGConfig"
        Me.DGConfig.RowHeadersVisible = False
        Me.DGConfig.RowHeadersWidth = 50
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGConfig.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGConfig.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGConfig.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.None
        Me.DGConfig.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DGConfig.Size = New System.Drawing.Size(307, 241)
        Me.DGConfig.TabIndex = 0
        Me.DGConfig.UseInternalPaging = False
        '
        'dgtPerfil
        '
        DataGridViewCellStyle4.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtPerfil.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgtPerfil.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtPerfil.HeaderText = "Perfil"
        Me.dgtPerfil.Name = "dgtPerfil"
        Me.dgtPerfil.ReadOnly = True
        Me.dgtPerfil.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtPerfil.Width = 240
        '
        'dgvSelectAll
        '
        Me.dgvSelectAll.HeaderText = " "
        Me.dgvSelectAll.Name = "dgvSelectAll"
        Me.dgvSelectAll.Width = 30
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = " "
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.Width = 18
        '
        'PreImpressao_Perfis
        '
        Me.Controls.Add(Me.gbFormato)
        Me.Location = New System.Drawing.Point(5, 5)
        Me.Size = New System.Drawing.Size(314, 278)
        Me.gbFormato.ResumeLayout(False)
        CType(Me.DGConfig, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents DGConfig As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtPerfil As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgvSelectAll As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CheckBox1 As Gizmox.WebGUI.Forms.CheckBox

End Class
