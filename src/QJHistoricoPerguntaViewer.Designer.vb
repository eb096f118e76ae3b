<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QJHistoricoPerguntaViewer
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
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.pnlPerguntas = New Gizmox.WebGUI.Forms.Panel()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbPerguntas = New Gizmox.WebGUI.Forms.ComboBox()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPerguntas.SuspendLayout()
        Me.SuspendLayout()
        '
        'dg
        '
        Me.dg.AllowDrag = False
        Me.dg.AllowUserToAddRows = False
        Me.dg.AllowUserToDeleteRows = False
        Me.dg.AllowUserToResizeRows = False
        Me.dg.ColumnHeadersHeight = 25
        Me.dg.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3})
        Me.dg.CustomTemplate = "TemporarioNovoStyle"
        Me.dg.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.dg.Location = New System.Drawing.Point(0, 39)
        Me.dg.MultiSelect = False
        Me.dg.Name = "dg"
        Me.dg.ReadOnly = True
        Me.dg.RowHeadersVisible = False
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.SelectionMode = Gizmox.WebGUI.Forms.DataGridViewSelectionMode.FullColumnSelect
        Me.dg.Size = New System.Drawing.Size(490, 253)
        Me.dg.TabIndex = 0
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Ação"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 70
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Data"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Width = 115
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Utilizador"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'pnlPerguntas
        '
        Me.pnlPerguntas.Controls.Add(Me.Label1)
        Me.pnlPerguntas.Controls.Add(Me.cmbPerguntas)
        Me.pnlPerguntas.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlPerguntas.Location = New System.Drawing.Point(0, 0)
        Me.pnlPerguntas.Name = "pnlPerguntas"
        Me.pnlPerguntas.Size = New System.Drawing.Size(490, 39)
        Me.pnlPerguntas.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Pergunta:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmbPerguntas
        '
        Me.cmbPerguntas.CustomTemplate = "TemporarioComboBox"
        Me.cmbPerguntas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbPerguntas.FormattingEnabled = True
        Me.cmbPerguntas.Location = New System.Drawing.Point(61, 8)
        Me.cmbPerguntas.Name = "cmbPerguntas"
        Me.cmbPerguntas.Size = New System.Drawing.Size(420, 21)
        Me.cmbPerguntas.TabIndex = 0
        '
        'QJHistoricoPerguntaViewer
        '
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.pnlPerguntas)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(490, 292)
        Me.Text = "Histórico"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPerguntas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents pnlPerguntas As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbPerguntas As Gizmox.WebGUI.Forms.ComboBox
End Class
