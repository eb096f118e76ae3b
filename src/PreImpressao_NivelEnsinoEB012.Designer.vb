<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_NivelEnsinoEB012
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.colDescr = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right, Gizmox.WebGUI.Forms.AnchorStyles)
        GroupBox2.Controls.Add(Me.chkAll)
        GroupBox2.Controls.Add(Me.dg)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 161)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Níveis de ensino"
        '
        'chkAll
        '
        Me.chkAll.AutoSize = True
        Me.chkAll.CustomTemplate = "TemporarioCheckBox"
        Me.chkAll.Location = New System.Drawing.Point(15, 19)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Size = New System.Drawing.Size(15, 14)
        Me.chkAll.TabIndex = 2
        Me.chkAll.Text = "Selecionar todos"
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right, Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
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
        'PreImpressao_NivelEnsinoEB012
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 175)
        GroupBox2.ResumeLayout(False)
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescr As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkAll As Gizmox.WebGUI.Forms.CheckBox
End Class
