<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JDiplomasBasicoMassa
    Inherits InovarMais.Core.Web.FormBase

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents dg As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents pnlFiltros As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlContent As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents cmbAnoLetivo As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents pnlTop As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlBottom As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btnPrint As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblTotalRegistos As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkSelectAll As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: o procedimento a seguir é exigido pelo Web Form Designer
    'Pode ser modificado usando o Web Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.dg = New Gizmox.WebGUI.Forms.DataGridView
        Me.pnlFiltros = New Gizmox.WebGUI.Forms.Panel
        Me.pnlContent = New Gizmox.WebGUI.Forms.Panel
        Me.cmbAnoLetivo = New Gizmox.WebGUI.Forms.ComboBox
        Me.Label1 = New Gizmox.WebGUI.Forms.Label
        Me.pnlTop = New Gizmox.WebGUI.Forms.Panel
        Me.lblTotalRegistos = New Gizmox.WebGUI.Forms.Label
        Me.pnlBottom = New Gizmox.WebGUI.Forms.Panel
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton
        Me.btnPrint = New Gizmox.WebGUI.Forms.Button
        Me.chkSelectAll = New Gizmox.WebGUI.Forms.CheckBox
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlContent.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'dg
        '
        Me.dg.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dg.CustomTemplate = "TemporarioNovoStyle"
        Me.dg.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.dg.Location = New System.Drawing.Point(0, 22)
        Me.dg.Name = "dg"
        Me.dg.RowHeadersVisible = False
        Me.dg.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dg.Size = New System.Drawing.Size(750, 370)
        Me.dg.TabIndex = 1
        '
        'pnlFiltros
        '
        Me.pnlFiltros.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlFiltros.Location = New System.Drawing.Point(0, 0)
        Me.pnlFiltros.Name = "pnlFiltros"
        Me.pnlFiltros.Size = New System.Drawing.Size(884, 22)
        Me.pnlFiltros.TabIndex = 0
        '
        'pnlContent
        '
        Me.pnlContent.Controls.Add(Me.dg)
        Me.pnlContent.Controls.Add(Me.pnlFiltros)
        Me.pnlContent.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 28)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(750, 392)
        Me.pnlContent.TabIndex = 1
        '
        'cmbAnoLetivo
        '
        Me.cmbAnoLetivo.CustomTemplate = "TemporarioComboBox"
        Me.cmbAnoLetivo.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnoLetivo.FormattingEnabled = True
        Me.cmbAnoLetivo.Location = New System.Drawing.Point(100, 3)
        Me.cmbAnoLetivo.Name = "cmbAnoLetivo"
        Me.cmbAnoLetivo.Size = New System.Drawing.Size(71, 21)
        Me.cmbAnoLetivo.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(39, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Ano letivo"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.cmbAnoLetivo)
        Me.pnlTop.Controls.Add(Me.Label1)
        Me.pnlTop.Controls.Add(Me.lblTotalRegistos)
        Me.pnlTop.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(884, 28)
        Me.pnlTop.TabIndex = 0
        '
        'lblTotalRegistos
        '
        Me.lblTotalRegistos.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.lblTotalRegistos.Location = New System.Drawing.Point(717, 4)
        Me.lblTotalRegistos.Name = "lblTotalRegistos"
        Me.lblTotalRegistos.Size = New System.Drawing.Size(158, 20)
        Me.lblTotalRegistos.TabIndex = 1
        Me.lblTotalRegistos.Text = "Contagem de registos: 99999"
        Me.lblTotalRegistos.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblTotalRegistos.Visible = False
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.gbFormato)
        Me.pnlBottom.Controls.Add(Me.btnPrint)
        Me.pnlBottom.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 420)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(750, 86)
        Me.pnlBottom.TabIndex = 2
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(9, 13)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(316, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtDoc
        '
        Me.rbtDoc.Checked = False
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(176, 24)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 1
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnPrint.CustomTemplate = "BtSoTexto"
        Me.btnPrint.Location = New System.Drawing.Point(426, 45)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(300, 28)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "Imprimir diploma para os alunos selecionados"
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.CustomTemplate = "TemporarioCheckBox"
        Me.chkSelectAll.Location = New System.Drawing.Point(12, 30)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(15, 14)
        Me.chkSelectAll.TabIndex = 0
        '
        'JDiplomasBasicoMassa
        '
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(750, 506)
        Me.Text = "Impressão diplomas ensino básico"
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlContent.ResumeLayout(False)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
