<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_PeriodosVarios
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI(tm) Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI(tm) Designer
    'It can be modified using the WebGUI(tm) Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle13 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.gb = New Gizmox.WebGUI.Forms.GroupBox()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.colDescricao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.pnlOrganizacao = New Gizmox.WebGUI.Forms.Panel()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbOrgs = New Gizmox.WebGUI.Forms.ComboBox()
        Me.lblInfo = New Gizmox.WebGUI.Forms.Label()
        Me.gb.SuspendLayout()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOrganizacao.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb
        '
        Me.gb.Controls.Add(Me.dg)
        Me.gb.Controls.Add(Me.pnlOrganizacao)
        Me.gb.Controls.Add(Me.lblInfo)
        Me.gb.CustomTemplate = "TemporarioTitulo"
        Me.gb.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb.ForeColor = System.Drawing.Color.Blue
        Me.gb.Location = New System.Drawing.Point(3, 3)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(322, 198)
        Me.gb.TabIndex = 0
        Me.gb.TabStop = False
        Me.gb.Text = "{0}"
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colSelect, Me.colDescricao})
        Me.dg.CustomTemplate = "TemporarioNovoStyle"
        Me.dg.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.dg.Location = New System.Drawing.Point(3, 82)
        Me.dg.Margin = New Gizmox.WebGUI.Forms.Padding(4)
        Me.dg.Name = "dg"
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(316, 113)
        Me.dg.TabIndex = 0
        '
        'colSelect
        '
        DataGridViewCellStyle13.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle13.NullValue = False
        Me.colSelect.DefaultCellStyle = DataGridViewCellStyle13
        Me.colSelect.HeaderText = " "
        Me.colSelect.Name = "colSelect"
        Me.colSelect.Width = 40
        '
        'colDescricao
        '
        Me.colDescricao.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescricao.DefaultCellStyle = DataGridViewCellStyle14
        Me.colDescricao.HeaderText = "Período"
        Me.colDescricao.Name = "colDescricao"
        Me.colDescricao.ReadOnly = True
        '
        'pnlOrganizacao
        '
        Me.pnlOrganizacao.Controls.Add(Me.Label1)
        Me.pnlOrganizacao.Controls.Add(Me.cmbOrgs)
        Me.pnlOrganizacao.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlOrganizacao.Location = New System.Drawing.Point(3, 53)
        Me.pnlOrganizacao.Name = "pnlOrganizacao"
        Me.pnlOrganizacao.Size = New System.Drawing.Size(316, 29)
        Me.pnlOrganizacao.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(4, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(77, 22)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Organização:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbOrgs
        '
        Me.cmbOrgs.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cmbOrgs.CustomTemplate = "TemporarioComboBox"
        Me.cmbOrgs.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbOrgs.FormattingEnabled = True
        Me.cmbOrgs.Location = New System.Drawing.Point(87, 4)
        Me.cmbOrgs.Name = "cmbOrgs"
        Me.cmbOrgs.Size = New System.Drawing.Size(223, 21)
        Me.cmbOrgs.TabIndex = 0
        '
        'lblInfo
        '
        Me.lblInfo.CustomTemplate = "LblAvisoDarkRed"
        Me.lblInfo.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.lblInfo.Location = New System.Drawing.Point(3, 18)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(316, 35)
        Me.lblInfo.TabIndex = 1
        Me.lblInfo.Visible = False
        '
        'PreImpressao_PeriodosVarios
        '
        Me.Controls.Add(Me.gb)
        Me.DockPadding.All = 3
        Me.Padding = New Gizmox.WebGUI.Forms.Padding(3)
        Me.Size = New System.Drawing.Size(328, 204)
        Me.gb.ResumeLayout(False)
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOrganizacao.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescricao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblInfo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents pnlOrganizacao As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbOrgs As Gizmox.WebGUI.Forms.ComboBox

End Class
