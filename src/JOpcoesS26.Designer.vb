<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JOpcoesS26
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
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtHoras = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtEntidade = New Gizmox.WebGUI.Forms.RadioButton()
        Me.txtObservacoes = New Gizmox.WebGUI.Forms.TextBox()
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtExcel = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtHoras)
        Me.GroupBox1.Controls.Add(Me.rbtEntidade)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(9, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 81)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Tipo"
        '
        'rbtHoras
        '
        Me.rbtHoras.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtHoras.Location = New System.Drawing.Point(13, 49)
        Me.rbtHoras.Name = "rbtHoras"
        Me.rbtHoras.Size = New System.Drawing.Size(272, 17)
        Me.rbtHoras.TabIndex = 0
        Me.rbtHoras.Text = "Entidade de acolhimento, horas e classificações"
        '
        'rbtEntidade
        '
        Me.rbtEntidade.Checked = True
        Me.rbtEntidade.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtEntidade.Location = New System.Drawing.Point(13, 22)
        Me.rbtEntidade.Name = "rbtEntidade"
        Me.rbtEntidade.Size = New System.Drawing.Size(272, 17)
        Me.rbtEntidade.TabIndex = 0
        Me.rbtEntidade.Text = "Entidade de acolhimento e classificação"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.AllowDrag = False
        Me.txtObservacoes.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.txtObservacoes.Location = New System.Drawing.Point(3, 17)
        Me.txtObservacoes.Multiline = True
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.Size = New System.Drawing.Size(282, 89)
        Me.txtObservacoes.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtObservacoes)
        Me.GroupBox2.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox2.Location = New System.Drawing.Point(9, 99)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 109)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Observações"
        '
        'rbtDoc
        '
        Me.rbtDoc.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(111, 24)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(71, 24)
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
        Me.rbtPDF.Location = New System.Drawing.Point(36, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(65, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtExcel
        '
        Me.rbtExcel.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtExcel.ForeColor = System.Drawing.Color.Blue
        Me.rbtExcel.Location = New System.Drawing.Point(196, 24)
        Me.rbtExcel.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtExcel.Name = "rbtExcel"
        Me.rbtExcel.Size = New System.Drawing.Size(75, 24)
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
        Me.gbFormato.Location = New System.Drawing.Point(9, 218)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(288, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(272, 289)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 4
        Me.btnSave.Text = "I"
        '
        'JOpcoesS26
        '
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(306, 323)
        Me.Text = "Opções impressão"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents rbtHoras As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbtEntidade As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents txtObservacoes As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtExcel As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
End Class
