<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP125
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
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
    Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
    Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
    Me.txtNotas = New Gizmox.WebGUI.Forms.TextBox()
    Me.cmbNomeMes = New Gizmox.WebGUI.Forms.ComboBox()
    Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
    Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
    Me.rbtExcel = New Gizmox.WebGUI.Forms.RadioButton()
    Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
    Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
    Me.rbtInicioCicloFormativo = New Gizmox.WebGUI.Forms.RadioButton()
    Me.rbtInicioAnoLetivo = New Gizmox.WebGUI.Forms.RadioButton()
    Me.gbNumAlunosFrequentar = New Gizmox.WebGUI.Forms.GroupBox()
    Me.GroupBox1.SuspendLayout()
    Me.gbFormato.SuspendLayout()
    Me.GroupBox2.SuspendLayout()
    Me.gbNumAlunosFrequentar.SuspendLayout()
    Me.SuspendLayout()
    '
    'BtImprimir
    '
    Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
    Me.BtImprimir.BackColor = System.Drawing.Color.White
    Me.BtImprimir.CustomTemplate = "BtImprime_Style"
    Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
    Me.BtImprimir.Location = New System.Drawing.Point(848, 266)
    Me.BtImprimir.Name = "BtImprimir"
    Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
    Me.BtImprimir.TabIndex = 0
    Me.BtImprimir.Text = "I"
    Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.txtNotas)
    Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
    Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
    Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
    Me.GroupBox1.Location = New System.Drawing.Point(13, 71)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(860, 183)
    Me.GroupBox1.TabIndex = 5
    Me.GroupBox1.TabStop = False
    Me.GroupBox1.Text = " Notas "
    '
    'txtNotas
    '
    Me.txtNotas.AllowDrag = False
    Me.txtNotas.Location = New System.Drawing.Point(4, 20)
    Me.txtNotas.MaxLength = 500
    Me.txtNotas.Multiline = True
    Me.txtNotas.Name = "txtNotas"
    Me.txtNotas.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
    Me.txtNotas.Size = New System.Drawing.Size(849, 149)
    Me.txtNotas.TabIndex = 0
    '
    'cmbNomeMes
    '
    Me.cmbNomeMes.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
    Me.cmbNomeMes.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
    Me.cmbNomeMes.CustomTemplate = "TemporarioComboBox"
    Me.cmbNomeMes.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
    Me.cmbNomeMes.ForeColor = System.Drawing.Color.DimGray
    Me.cmbNomeMes.Location = New System.Drawing.Point(19, 18)
    Me.cmbNomeMes.MaxDropDownItems = 12
    Me.cmbNomeMes.Name = "cmbNomeMes"
    Me.cmbNomeMes.Size = New System.Drawing.Size(236, 21)
    Me.cmbNomeMes.TabIndex = 4
    '
    'rbtDoc
    '
    Me.rbtDoc.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
    Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
    Me.rbtDoc.Location = New System.Drawing.Point(114, 18)
    Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtDoc.Name = "rbtDoc"
    Me.rbtDoc.Size = New System.Drawing.Size(75, 21)
    Me.rbtDoc.TabIndex = 1
    Me.rbtDoc.Tag = "1"
    Me.rbtDoc.Text = "Word"
    '
    'rbtPDF
    '
    Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
    Me.rbtPDF.Checked = True
    Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
    Me.rbtPDF.Location = New System.Drawing.Point(19, 18)
    Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtPDF.Name = "rbtPDF"
    Me.rbtPDF.Size = New System.Drawing.Size(75, 21)
    Me.rbtPDF.TabIndex = 0
    Me.rbtPDF.Tag = "1"
    Me.rbtPDF.Text = "PDF"
    '
    'rbtExcel
    '
    Me.rbtExcel.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtExcel.ForeColor = System.Drawing.Color.Blue
    Me.rbtExcel.Location = New System.Drawing.Point(209, 18)
    Me.rbtExcel.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtExcel.Name = "rbtExcel"
    Me.rbtExcel.Size = New System.Drawing.Size(52, 21)
    Me.rbtExcel.TabIndex = 2
    Me.rbtExcel.Tag = "2"
    Me.rbtExcel.Text = "Excel"
    '
    'gbFormato
    '
    Me.gbFormato.Controls.Add(Me.rbtDoc)
    Me.gbFormato.Controls.Add(Me.rbtPDF)
    Me.gbFormato.Controls.Add(Me.rbtExcel)
    Me.gbFormato.CustomTemplate = "TemporarioTitulo"
    Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
    Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.gbFormato.ForeColor = System.Drawing.Color.Blue
    Me.gbFormato.Location = New System.Drawing.Point(601, 9)
    Me.gbFormato.Name = "gbFormato"
    Me.gbFormato.Size = New System.Drawing.Size(272, 50)
    Me.gbFormato.TabIndex = 0
    Me.gbFormato.TabStop = False
    Me.gbFormato.Text = "Formato"
    '
    'GroupBox2
    '
    Me.GroupBox2.Controls.Add(Me.cmbNomeMes)
    Me.GroupBox2.CustomTemplate = "TemporarioTitulo"
    Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
    Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
    Me.GroupBox2.Location = New System.Drawing.Point(13, 9)
    Me.GroupBox2.Name = "GroupBox2"
    Me.GroupBox2.Size = New System.Drawing.Size(272, 50)
    Me.GroupBox2.TabIndex = 0
    Me.GroupBox2.TabStop = False
    Me.GroupBox2.Text = "Mês"
    '
    'rbtInicioCicloFormativo
    '
    Me.rbtInicioCicloFormativo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
    Me.rbtInicioCicloFormativo.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtInicioCicloFormativo.ForeColor = System.Drawing.Color.Blue
    Me.rbtInicioCicloFormativo.Location = New System.Drawing.Point(14, 18)
    Me.rbtInicioCicloFormativo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtInicioCicloFormativo.Name = "rbtInicioCicloFormativo"
    Me.rbtInicioCicloFormativo.Size = New System.Drawing.Size(138, 21)
    Me.rbtInicioCicloFormativo.TabIndex = 0
    Me.rbtInicioCicloFormativo.Tag = "1"
    Me.rbtInicioCicloFormativo.Text = "Início ciclo formativo"
    '
    'rbtInicioAnoLetivo
    '
    Me.rbtInicioAnoLetivo.Checked = True
    Me.rbtInicioAnoLetivo.CustomTemplate = "TemporarioRadioButtonStyler"
    Me.rbtInicioAnoLetivo.ForeColor = System.Drawing.Color.Blue
    Me.rbtInicioAnoLetivo.Location = New System.Drawing.Point(164, 18)
    Me.rbtInicioAnoLetivo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
    Me.rbtInicioAnoLetivo.Name = "rbtInicioAnoLetivo"
    Me.rbtInicioAnoLetivo.Size = New System.Drawing.Size(105, 21)
    Me.rbtInicioAnoLetivo.TabIndex = 2
    Me.rbtInicioAnoLetivo.Tag = "2"
    Me.rbtInicioAnoLetivo.Text = "Início ano letivo"
    '
    'gbNumAlunosFrequentar
    '
    Me.gbNumAlunosFrequentar.Controls.Add(Me.rbtInicioCicloFormativo)
    Me.gbNumAlunosFrequentar.Controls.Add(Me.rbtInicioAnoLetivo)
    Me.gbNumAlunosFrequentar.CustomTemplate = "TemporarioTitulo"
    Me.gbNumAlunosFrequentar.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
    Me.gbNumAlunosFrequentar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.gbNumAlunosFrequentar.ForeColor = System.Drawing.Color.Blue
    Me.gbNumAlunosFrequentar.Location = New System.Drawing.Point(307, 9)
    Me.gbNumAlunosFrequentar.Name = "gbNumAlunosFrequentar"
    Me.gbNumAlunosFrequentar.Size = New System.Drawing.Size(272, 50)
    Me.gbNumAlunosFrequentar.TabIndex = 0
    Me.gbNumAlunosFrequentar.TabStop = False
    Me.gbNumAlunosFrequentar.Text = "N.º alunos a frequentar"
    '
    'JEscolherDadosP125
    '
    Me.BackColor = System.Drawing.Color.LightSteelBlue
    Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
    Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
    Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
    Me.Controls.Add(Me.gbNumAlunosFrequentar)
    Me.Controls.Add(Me.gbFormato)
    Me.Controls.Add(Me.GroupBox2)
    Me.Controls.Add(Me.BtImprimir)
    Me.Controls.Add(Me.GroupBox1)
    Me.CustomTemplate = "PopUpMove"
    Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
    Me.Size = New System.Drawing.Size(890, 300)
    Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
    Me.GroupBox1.ResumeLayout(False)
    Me.gbFormato.ResumeLayout(False)
    Me.GroupBox2.ResumeLayout(False)
    Me.gbNumAlunosFrequentar.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents txtNotas As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents cmbNomeMes As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtExcel As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtInicioCicloFormativo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtInicioAnoLetivo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbNumAlunosFrequentar As Gizmox.WebGUI.Forms.GroupBox
End Class
