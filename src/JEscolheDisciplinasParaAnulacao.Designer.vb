<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolheDisciplinasParaAnulacao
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
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.DGDisciplina = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtDisciplinas = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtAnulou = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtAno = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ckbIncluirMotivo = New Gizmox.WebGUI.Forms.CheckBox()
        CType(Me.DGDisciplina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(316, 353)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'DGDisciplina
        '
        Me.DGDisciplina.AllowDrag = False
        Me.DGDisciplina.AllowUserToAddRows = False
        Me.DGDisciplina.AllowUserToDeleteRows = False
        Me.DGDisciplina.AllowUserToResizeColumns = False
        Me.DGDisciplina.AllowUserToResizeRows = False
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplina.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGDisciplina.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.DGDisciplina.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGDisciplina.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle5.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGDisciplina.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGDisciplina.ColumnHeadersHeight = 26
        Me.DGDisciplina.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtDisciplinas, Me.dgtAnulou, Me.dgtAno})
        Me.DGDisciplina.CustomTemplate = "TemporarioNovoStyle"
        Me.DGDisciplina.EditMode = Gizmox.WebGUI.Forms.DataGridViewEditMode.EditOnEnter
        Me.DGDisciplina.Location = New System.Drawing.Point(9, 9)
        Me.DGDisciplina.MultiSelect = False
        Me.DGDisciplina.Name = "DGDisciplina"
        Me.DGDisciplina.RowHeadersVisible = False
        Me.DGDisciplina.RowHeadersWidth = 50
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplina.RowsDefaultCellStyle = DataGridViewCellStyle6
        Me.DGDisciplina.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplina.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGDisciplina.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGDisciplina.Size = New System.Drawing.Size(332, 329)
        Me.DGDisciplina.TabIndex = 0
        Me.DGDisciplina.UseInternalPaging = False
        '
        'dgtDisciplinas
        '
        Me.dgtDisciplinas.DataPropertyName = "NomeExtenso"
        Me.dgtDisciplinas.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtDisciplinas.HeaderText = "Disciplinas"
        Me.dgtDisciplinas.Name = "dgtDisciplinas"
        Me.dgtDisciplinas.ReadOnly = True
        Me.dgtDisciplinas.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtDisciplinas.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtDisciplinas.Width = 280
        '
        'dgtAnulou
        '
        Me.dgtAnulou.HeaderText = "Anular"
        Me.dgtAnulou.Name = "dgtAnulou"
        Me.dgtAnulou.Width = 52
        '
        'dgtAno
        '
        Me.dgtAno.Name = "dgtAno"
        Me.dgtAno.Visible = False
        '
        'ckbIncluirMotivo
        '
        Me.ckbIncluirMotivo.CustomTemplate = "TemporarioCheckBox"
        Me.ckbIncluirMotivo.Location = New System.Drawing.Point(13, 353)
        Me.ckbIncluirMotivo.Name = "ckbIncluirMotivo"
        Me.ckbIncluirMotivo.Size = New System.Drawing.Size(289, 24)
        Me.ckbIncluirMotivo.TabIndex = 1
        Me.ckbIncluirMotivo.Text = "Mostrar campo para indicar motivo do pedido?"
        '
        'JEscolheDisciplinasParaAnulacao
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.ckbIncluirMotivo)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.DGDisciplina)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(353, 387)
        Me.Text = "ESCOLHER DISCIPLINAS PARA ANULAÇÃO"
        CType(Me.DGDisciplina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents DGDisciplina As Gizmox.WebGUI.Forms.DataGridView
    Private WithEvents dgtDisciplinas As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents dgtAnulou As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Private WithEvents dgtAno As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents ckbIncluirMotivo As Gizmox.WebGUI.Forms.CheckBox
End Class
