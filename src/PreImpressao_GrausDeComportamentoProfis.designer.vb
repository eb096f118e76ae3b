<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_GrausDeComportamentoProfis
    Inherits Gizmox.WebGUI.Forms.UserControl

    'Control overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required Gizmox designer variable.
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Gizmox Designer
    'It can be modified using the Gizmox Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.colSelect = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.colDescr = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.chkTodos)
        GroupBox2.Controls.Add(Me.dg)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "gbTitulo"
        GroupBox2.Size = New System.Drawing.Size(313, 177)
        GroupBox2.TabIndex = 4
        GroupBox2.TabStop = False
        GroupBox2.Text = "Selecionar graus a imprimir"
        '
        'chkTodos
        '
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.Location = New System.Drawing.Point(6, 19)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Padding = New Gizmox.WebGUI.Forms.Padding(8, 0, 0, 0)
        Me.chkTodos.Size = New System.Drawing.Size(297, 24)
        Me.chkTodos.TabIndex = 1
        Me.chkTodos.Text = "Todos"
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dg.ColumnHeadersVisible = False
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.colSelect, Me.colDescr})
        Me.dg.CustomTemplate = "TemporarioNovoStyle NoGridLines"
        Me.dg.Location = New System.Drawing.Point(6, 43)
        Me.dg.Name = "dg"
        Me.dg.RowHeadersVisible = False
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(297, 120)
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
        'rbtnNao
        '
        Me.rbtnNao.Checked = True
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 6
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'PreImpressao_GrausDeComportamentoProfis
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 189)
        GroupBox2.ResumeLayout(False)
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents colSelect As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents colDescr As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
End Class
