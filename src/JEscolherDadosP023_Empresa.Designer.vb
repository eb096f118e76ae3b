<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP023_Empresa
    Inherits InovarMais.Core.Web.FormBase

    'Windows Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer generated code
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.chkTodas = New Gizmox.WebGUI.Forms.CheckBox
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtEmpresa = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbEmpresa = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(343, 283)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 27)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'chkTodas
        '
        Me.chkTodas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodas.Location = New System.Drawing.Point(14, 283)
        Me.chkTodas.Name = "chkTodas"
        Me.chkTodas.Size = New System.Drawing.Size(200, 24)
        Me.chkTodas.TabIndex = 2
        Me.chkTodas.Text = "Todas as empresas"
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtEmpresa, Me.ckbEmpresa})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(14, 14)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(354, 260)
        Me.DG.TabIndex = 1
        Me.DG.UseInternalPaging = False
        '
        'dgtEmpresa
        '
        Me.dgtEmpresa.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgtEmpresa.HeaderText = "Empresa"
        Me.dgtEmpresa.Name = "dgtEmpresa"
        Me.dgtEmpresa.ReadOnly = True
        '
        'ckbEmpresa
        '
        Me.ckbEmpresa.HeaderText = " "
        Me.ckbEmpresa.Name = "ckbEmpresa"
        Me.ckbEmpresa.Width = 30
        '
        'JEscolherDadosP023_Empresa
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.DG)
        Me.Controls.Add(Me.chkTodas)
        Me.Controls.Add(Me.BtImprimir)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(381, 323)
        Me.Text = "SELECIONAR EMPRESAS PARA A IMPRESSÃO"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkTodas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtEmpresa As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbEmpresa As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
End Class
