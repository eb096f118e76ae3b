<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucSelectorTurmas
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
        Dim Panel1 As Gizmox.WebGUI.Forms.Panel
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.dgAnos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colSelectAnos = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.colDescricaoAno = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.pnlPesquisa = New Gizmox.WebGUI.Forms.Panel()
        Me.dgTurmas = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colSelectTurmas = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.colDescricaoTurmas = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgNiveis = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colSelectNiveis = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.colDescricaoNiveis = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel3 = New Gizmox.WebGUI.Forms.Panel()
        Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Panel1.SuspendLayout()
        CType(Me.dgAnos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPesquisa.SuspendLayout()
        CType(Me.dgTurmas, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dgNiveis, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Panel1.Controls.Add(Me.dgAnos)
        Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Panel1.DockPadding.Bottom = 5
        Panel1.DockPadding.Top = 5
        Panel1.Location = New System.Drawing.Point(5, 169)
        Panel1.Name = "Panel1"
        Panel1.Padding = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 5)
        Panel1.Size = New System.Drawing.Size(246, 190)
        Panel1.TabIndex = 3
        '
        'dgAnos
        '
        Me.dgAnos.AllowDrag = False
        Me.dgAnos.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgAnos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colSelectAnos, Me.colDescricaoAno})
        Me.dgAnos.CustomTemplate = "TemporarioNovoStyle"
        Me.dgAnos.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.dgAnos.Location = New System.Drawing.Point(0, 5)
        Me.dgAnos.Name = "dgAnos"
        Me.dgAnos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgAnos.Size = New System.Drawing.Size(246, 94)
        Me.dgAnos.TabIndex = 1
        Me.dgAnos.UseInternalPaging = False
        '
        'colSelectAnos
        '
        DataGridViewCellStyle4.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.NullValue = False
        Me.colSelectAnos.DefaultCellStyle = DataGridViewCellStyle4
        Me.colSelectAnos.HeaderText = " "
        Me.colSelectAnos.Name = "colSelectAnos"
        Me.colSelectAnos.Width = 30
        '
        'colDescricaoAno
        '
        Me.colDescricaoAno.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescricaoAno.DefaultCellStyle = DataGridViewCellStyle5
        Me.colDescricaoAno.HeaderText = "Ano"
        Me.colDescricaoAno.Name = "colDescricaoAno"
        Me.colDescricaoAno.ReadOnly = True
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendasLeft"
        Label1.Dock = Gizmox.WebGUI.Forms.DockStyle.Left
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(0, 0)
        Label1.Name = "lblDTIdent"
        Label1.Size = New System.Drawing.Size(32, 25)
        Label1.TabIndex = 0
        Label1.Text = "Tipo:"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlPesquisa
        '
        Me.pnlPesquisa.Controls.Add(Me.Panel3)
        Me.pnlPesquisa.Controls.Add(Panel1)
        Me.pnlPesquisa.Controls.Add(Me.Panel2)
        Me.pnlPesquisa.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pnlPesquisa.DockPadding.All = 5
        Me.pnlPesquisa.Location = New System.Drawing.Point(0, 0)
        Me.pnlPesquisa.Name = "pnlPesquisa"
        Me.pnlPesquisa.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.pnlPesquisa.Size = New System.Drawing.Size(256, 595)
        Me.pnlPesquisa.TabIndex = 0
        '
        'dgTurmas
        '
        Me.dgTurmas.AllowDrag = False
        Me.dgTurmas.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgTurmas.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colSelectTurmas, Me.colDescricaoTurmas})
        Me.dgTurmas.CustomTemplate = "TemporarioNovoStyle"
        Me.dgTurmas.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.dgTurmas.Location = New System.Drawing.Point(0, 0)
        Me.dgTurmas.Name = "dgTurmas"
        Me.dgTurmas.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgTurmas.Size = New System.Drawing.Size(246, 231)
        Me.dgTurmas.TabIndex = 2
        Me.dgTurmas.UseInternalPaging = False
        '
        'colSelectTurmas
        '
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.NullValue = False
        Me.colSelectTurmas.DefaultCellStyle = DataGridViewCellStyle1
        Me.colSelectTurmas.HeaderText = " "
        Me.colSelectTurmas.Name = "colSelectTurmas"
        Me.colSelectTurmas.Width = 30
        '
        'colDescricaoTurmas
        '
        Me.colDescricaoTurmas.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescricaoTurmas.DefaultCellStyle = DataGridViewCellStyle2
        Me.colDescricaoTurmas.HeaderText = "Turma"
        Me.colDescricaoTurmas.Name = "colDescricaoTurmas"
        Me.colDescricaoTurmas.ReadOnly = True
        '
        'dgNiveis
        '
        Me.dgNiveis.AllowDrag = False
        Me.dgNiveis.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgNiveis.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colSelectNiveis, Me.colDescricaoNiveis})
        Me.dgNiveis.CustomTemplate = "TemporarioNovoStyle"
        Me.dgNiveis.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.dgNiveis.Location = New System.Drawing.Point(0, 0)
        Me.dgNiveis.Name = "dgNiveis"
        Me.dgNiveis.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgNiveis.Size = New System.Drawing.Size(246, 100)
        Me.dgNiveis.TabIndex = 0
        Me.dgNiveis.UseInternalPaging = False
        '
        'colSelectNiveis
        '
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.NullValue = False
        Me.colSelectNiveis.DefaultCellStyle = DataGridViewCellStyle3
        Me.colSelectNiveis.HeaderText = " "
        Me.colSelectNiveis.Name = "colSelectNiveis"
        Me.colSelectNiveis.Width = 30
        '
        'colDescricaoNiveis
        '
        Me.colDescricaoNiveis.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.colDescricaoNiveis.DefaultCellStyle = DataGridViewCellStyle6
        Me.colDescricaoNiveis.HeaderText = "Nível de ensino"
        Me.colDescricaoNiveis.Name = "colDescricaoNiveis"
        Me.colDescricaoNiveis.ReadOnly = True
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.dgNiveis)
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(5, 5)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(246, 164)
        Me.Panel2.TabIndex = 4
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.dgTurmas)
        Me.Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(5, 359)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(246, 231)
        Me.Panel3.TabIndex = 5
        '
        'ucSelectorTurmas
        '
        Me.Controls.Add(Me.pnlPesquisa)
        Me.Size = New System.Drawing.Size(256, 595)
        Panel1.ResumeLayout(False)
        CType(Me.dgAnos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPesquisa.ResumeLayout(False)
        CType(Me.dgTurmas, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dgNiveis, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlPesquisa As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents dgNiveis As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelectNiveis As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescricaoNiveis As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgTurmas As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelectTurmas As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescricaoTurmas As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgAnos As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelectAnos As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescricaoAno As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel3 As Gizmox.WebGUI.Forms.Panel
End Class
