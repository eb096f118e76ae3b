<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherAutocarros
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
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
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtGravar = New Gizmox.WebGUI.Forms.Button()
        Me.DGAlinea = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtCod = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.cgtAutocarro = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtAtivo = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkAtivo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.btnExcel = New Gizmox.WebGUI.Forms.Button()
        CType(Me.DGAlinea, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtGravar
        '
        Me.BtGravar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtGravar.BackColor = System.Drawing.Color.White
        Me.BtGravar.CustomTemplate = "BtImprime_Style"
        Me.BtGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtGravar.ForeColor = System.Drawing.Color.Blue
        Me.BtGravar.Location = New System.Drawing.Point(302, 300)
        Me.BtGravar.Name = "BtGravar"
        Me.BtGravar.Size = New System.Drawing.Size(25, 25)
        Me.BtGravar.TabIndex = 4
        Me.BtGravar.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtGravar, "Imprimir")
        '
        'DGAlinea
        '
        Me.DGAlinea.AllowDrag = False
        Me.DGAlinea.AllowUserToAddRows = False
        Me.DGAlinea.AllowUserToDeleteRows = False
        Me.DGAlinea.AllowUserToResizeColumns = False
        Me.DGAlinea.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlinea.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGAlinea.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.DGAlinea.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.WhiteSmoke, System.Drawing.Color))
        Me.DGAlinea.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGAlinea.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlinea.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGAlinea.ColumnHeadersHeight = 26
        Me.DGAlinea.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtCod, Me.cgtAutocarro, Me.dgtAtivo, Me.DataGridViewTextBoxColumn4})
        Me.DGAlinea.CustomTemplate = "TemporarioNovoStyle"
        Me.DGAlinea.Location = New System.Drawing.Point(5, 6)
        Me.DGAlinea.Name = "DGAlinea"
        Me.DGAlinea.RowHeadersVisible = False
        Me.DGAlinea.RowHeadersWidth = 50
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlinea.RowsDefaultCellStyle = DataGridViewCellStyle3
        Me.DGAlinea.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlinea.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGAlinea.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.DGAlinea.Size = New System.Drawing.Size(322, 273)
        Me.DGAlinea.TabIndex = 1
        '
        'dgtCod
        '
        Me.dgtCod.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle4.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtCod.DefaultCellStyle = DataGridViewCellStyle4
        Me.dgtCod.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtCod.HeaderText = "Codigo"
        Me.dgtCod.Name = "dgtCod"
        Me.dgtCod.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtCod.Width = 80
        '
        'cgtAutocarro
        '
        Me.cgtAutocarro.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle5.Padding = New Gizmox.WebGUI.Forms.Padding(5, 0, 20, 0)
        Me.cgtAutocarro.DefaultCellStyle = DataGridViewCellStyle5
        Me.cgtAutocarro.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.cgtAutocarro.HeaderText = "Designação"
        Me.cgtAutocarro.Name = "cgtAutocarro"
        Me.cgtAutocarro.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.cgtAutocarro.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.cgtAutocarro.Width = 200
        '
        'dgtAtivo
        '
        Me.dgtAtivo.HeaderText = " "
        Me.dgtAtivo.Name = "dgtAtivo"
        Me.dgtAtivo.Width = 20
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = " "
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Width = 16
        '
        'chkAtivo
        '
        Me.chkAtivo.Checked = True
        Me.chkAtivo.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkAtivo.Location = New System.Drawing.Point(289, 12)
        Me.chkAtivo.Name = "chkAtivo"
        Me.chkAtivo.Size = New System.Drawing.Size(16, 17)
        Me.chkAtivo.TabIndex = 2
        Me.chkAtivo.Text = " "
        Me.ToolTip1.SetToolTip(Me.chkAtivo, "Marcar/Desmarcar")
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'btnExcel
        '
        Me.btnExcel.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnExcel.BackColor = System.Drawing.Color.White
        Me.btnExcel.CustomTemplate = "BtExcel_Style"
        Me.btnExcel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnExcel.ForeColor = System.Drawing.Color.Blue
        Me.btnExcel.Location = New System.Drawing.Point(265, 300)
        Me.btnExcel.Name = "btnExcel"
        Me.btnExcel.Size = New System.Drawing.Size(25, 25)
        Me.btnExcel.TabIndex = 5
        Me.btnExcel.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnExcel, "Imprimir")
        '
        'JEscolherAutocarros
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.Blue, System.Drawing.Color))
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btnExcel)
        Me.Controls.Add(Me.BtGravar)
        Me.Controls.Add(Me.chkAtivo)
        Me.Controls.Add(Me.DGAlinea)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(333, 334)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "SELECIONAR AUTOCARROS"
        CType(Me.DGAlinea, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents BtGravar As Gizmox.WebGUI.Forms.Button
    Private WithEvents DGAlinea As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtCod As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents cgtAutocarro As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtAtivo As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkAtivo As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents btnExcel As Gizmox.WebGUI.Forms.Button
End Class
