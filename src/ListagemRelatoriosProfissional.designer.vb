<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ListagemRelatoriosProfissional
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
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.btGravar = New Gizmox.WebGUI.Forms.Button()
        Me.DGListagemRelatorios = New Gizmox.WebGUI.Forms.DataGridView()
        Me.DGTNomeRelatorio = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DGTCodigoRelatorio = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtCertificacao = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtChkDadosPessoais = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtMostrarRelatorio = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.lblInfo = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DGListagemRelatorios, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btGravar
        '
        Me.btGravar.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btGravar.BackColor = System.Drawing.Color.White
        Me.btGravar.CustomTemplate = "BtGravar_Style"
        Me.btGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btGravar.ForeColor = System.Drawing.Color.Blue
        Me.btGravar.Location = New System.Drawing.Point(730, 426)
        Me.btGravar.Name = "btGravar"
        Me.btGravar.Size = New System.Drawing.Size(23, 25)
        Me.btGravar.TabIndex = 0
        Me.btGravar.Text = "G"
        Me.ToolTip1.SetToolTip(Me.btGravar, "Gravar")
        '
        'DGListagemRelatorios
        '
        Me.DGListagemRelatorios.AllowDrag = False
        Me.DGListagemRelatorios.AllowUserToAddRows = False
        Me.DGListagemRelatorios.AllowUserToDeleteRows = False
        Me.DGListagemRelatorios.AllowUserToResizeColumns = False
        Me.DGListagemRelatorios.AllowUserToResizeRows = False
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGListagemRelatorios.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGListagemRelatorios.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.DGListagemRelatorios.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle1.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle1.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGListagemRelatorios.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGListagemRelatorios.ColumnHeadersHeight = 35
        Me.DGListagemRelatorios.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.DGTNomeRelatorio, Me.DGTCodigoRelatorio, Me.dgtCertificacao, Me.dgtChkDadosPessoais, Me.dgtMostrarRelatorio, Me.DataGridViewTextBoxColumn1})
        Me.DGListagemRelatorios.CustomTemplate = "TemporarioNovoStyle"
        Me.DGListagemRelatorios.Location = New System.Drawing.Point(12, 46)
        Me.DGListagemRelatorios.Name = "DGListagemRelatorios"
        Me.DGListagemRelatorios.RowHeadersVisible = False
        Me.DGListagemRelatorios.RowHeadersWidth = 50
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGListagemRelatorios.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.DGListagemRelatorios.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGListagemRelatorios.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGListagemRelatorios.Size = New System.Drawing.Size(741, 361)
        Me.DGListagemRelatorios.TabIndex = 3
        Me.DGListagemRelatorios.UseInternalPaging = False
        '
        'DGTNomeRelatorio
        '
        Me.DGTNomeRelatorio.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle3.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 20, 0)
        Me.DGTNomeRelatorio.DefaultCellStyle = DataGridViewCellStyle3
        Me.DGTNomeRelatorio.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.DGTNomeRelatorio.HeaderText = "Nome"
        Me.DGTNomeRelatorio.MinimumWidth = 100
        Me.DGTNomeRelatorio.Name = "DGTNomeRelatorio"
        Me.DGTNomeRelatorio.ReadOnly = True
        Me.DGTNomeRelatorio.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.DGTNomeRelatorio.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGTCodigoRelatorio
        '
        Me.DGTCodigoRelatorio.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGTCodigoRelatorio.DefaultCellStyle = DataGridViewCellStyle5
        Me.DGTCodigoRelatorio.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.DGTCodigoRelatorio.HeaderText = "Descrição"
        Me.DGTCodigoRelatorio.Name = "DGTCodigoRelatorio"
        Me.DGTCodigoRelatorio.ReadOnly = True
        Me.DGTCodigoRelatorio.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.DGTCodigoRelatorio.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'dgtCertificacao
        '
        Me.dgtCertificacao.HeaderText = "Certificação"
        Me.dgtCertificacao.Name = "dgtCertificacao"
        '
        'dgtChkDadosPessoais
        '
        Me.dgtChkDadosPessoais.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtChkDadosPessoais.HeaderText = "Dados Pessoais"
        Me.dgtChkDadosPessoais.Name = "dgtChkDadosPessoais"
        Me.dgtChkDadosPessoais.ReadOnly = True
        Me.dgtChkDadosPessoais.Width = 99
        '
        'dgtMostrarRelatorio
        '
        Me.dgtMostrarRelatorio.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtMostrarRelatorio.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtMostrarRelatorio.HeaderText = "Mostrar"
        Me.dgtMostrarRelatorio.Name = "dgtMostrarRelatorio"
        Me.dgtMostrarRelatorio.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtMostrarRelatorio.Width = 70
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn1.HeaderText = " "
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 18
        '
        'lblInfo
        '
        Me.lblInfo.CustomTemplate = "LblAviso"
        Me.lblInfo.Location = New System.Drawing.Point(11, 413)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(539, 32)
        Me.lblInfo.TabIndex = 4
        Me.lblInfo.Text = "A impressão dos relatórios assinalados na coluna ""Dados pessoais"" será registada."
        '
        'ListagemRelatoriosProfissional
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btGravar)
        Me.Controls.Add(Me.DGListagemRelatorios)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(762, 460)
        Me.Text = "LISTAGEM DE RELATÓRIOS"
        CType(Me.DGListagemRelatorios, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DGListagemRelatorios As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents DGTCodigoRelatorio As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGTNomeRelatorio As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents btGravar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents dgtMostrarRelatorio As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtCertificacao As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtChkDadosPessoais As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents lblInfo As Gizmox.WebGUI.Forms.Label
End Class
