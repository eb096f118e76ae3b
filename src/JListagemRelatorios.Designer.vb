<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JListagemRelatorios
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents dgtDadosSensiveis As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents lblInfo As Gizmox.WebGUI.Forms.Label

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn8 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Me.DGListagemRelatorios = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtCodigo = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtRelatorio = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtCertificacao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtDadosSensiveis = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtchkVisivel = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.lblInfo = New Gizmox.WebGUI.Forms.Label()
        DataGridViewTextBoxColumn8 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGListagemRelatorios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DataGridViewTextBoxColumn8
        '
        DataGridViewTextBoxColumn8.HeaderText = " "
        DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn1"
        DataGridViewTextBoxColumn8.ReadOnly = true
        DataGridViewTextBoxColumn8.Width = 18
        '
        'DGListagemRelatorios
        '
        Me.DGListagemRelatorios.AllowDrag = false
        Me.DGListagemRelatorios.AllowUserToAddRows = false
        Me.DGListagemRelatorios.AllowUserToDeleteRows = false
        Me.DGListagemRelatorios.AllowUserToResizeColumns = false
        Me.DGListagemRelatorios.AllowUserToResizeRows = false
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGListagemRelatorios.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DGListagemRelatorios.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.DGListagemRelatorios.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle3.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGListagemRelatorios.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGListagemRelatorios.ColumnHeadersHeight = 35
        Me.DGListagemRelatorios.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtCodigo, Me.dgtRelatorio, Me.dgtCertificacao, Me.dgtDadosSensiveis, Me.dgtchkVisivel, DataGridViewTextBoxColumn8})
        Me.DGListagemRelatorios.CustomTemplate = "TemporarioNovoStyle HeaderMMaior"
        Me.DGListagemRelatorios.Location = New System.Drawing.Point(9, 9)
        Me.DGListagemRelatorios.MultiSelect = false
        Me.DGListagemRelatorios.Name = "DGListagemRelatorios"
        Me.DGListagemRelatorios.RowHeadersVisible = false
        Me.DGListagemRelatorios.RowHeadersWidth = 50
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DGListagemRelatorios.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGListagemRelatorios.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGListagemRelatorios.Size = New System.Drawing.Size(600, 361)
        Me.DGListagemRelatorios.TabIndex = 3
        Me.DGListagemRelatorios.UseInternalPaging = false
        '
        'dgtCodigo
        '
        Me.dgtCodigo.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle8.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle8.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtCodigo.DefaultCellStyle = DataGridViewCellStyle8
        Me.dgtCodigo.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtCodigo.HeaderText = "Código"
        Me.dgtCodigo.Name = "dgtCodigo"
        Me.dgtCodigo.ReadOnly = true
        Me.dgtCodigo.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtCodigo.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtCodigo.Width = 90
        '
        'dgtRelatorio
        '
        Me.dgtRelatorio.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle9.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle9.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 20, 0)
        Me.dgtRelatorio.DefaultCellStyle = DataGridViewCellStyle9
        Me.dgtRelatorio.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtRelatorio.HeaderText = "Relatório"
        Me.dgtRelatorio.Name = "dgtRelatorio"
        Me.dgtRelatorio.ReadOnly = true
        Me.dgtRelatorio.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtRelatorio.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgtCertificacao
        '
        Me.dgtCertificacao.HeaderText = "Certificação"
        Me.dgtCertificacao.Name = "dgtCertificacao"
        '
        'dgtDadosSensiveis
        '
        Me.dgtDadosSensiveis.HeaderText = "Dados pessoais"
        Me.dgtDadosSensiveis.Name = "dgtDadosSensiveis"
        Me.dgtDadosSensiveis.ReadOnly = true
        Me.dgtDadosSensiveis.Width = 60
        '
        'dgtchkVisivel
        '
        Me.dgtchkVisivel.HeaderText = "Visível"
        Me.dgtchkVisivel.Name = "dgtchkVisivel"
        Me.dgtchkVisivel.Width = 50
        '
        'ToolTip1
        '
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right),Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtGravar_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(583, 381)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(26, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "G"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Guardar")
        '
        'lblInfo
        '
        Me.lblInfo.CustomTemplate = "LblAviso"
        Me.lblInfo.Location = New System.Drawing.Point(9, 375)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(539, 32)
        Me.lblInfo.TabIndex = 4
        Me.lblInfo.Text = "A impressão dos relatórios assinalados na coluna ""Dados pessoais"" será registada."
        '
        'JListagemRelatorios
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.DGListagemRelatorios)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(620, 416)
        Me.Text = "LISTAGEM DE RELATÓRIOS"
        CType(Me.DGListagemRelatorios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)

End Sub
    Private WithEvents DGListagemRelatorios As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtCodigo As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtRelatorio As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents dgtchkVisivel As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents dgtCertificacao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
End Class
