<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JOpcoesAO23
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
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.ckbCertMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbCertFreq = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbRegistoAvaliacao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckbBoletimTransferencia = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.txtObservacoes = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.dtpDataPrevista = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.txtNome = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtParentesco = New Gizmox.WebGUI.Forms.TextBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(234, 17)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Documentos a requerer"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ckbCertMatricula
        '
        Me.ckbCertMatricula.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbCertMatricula.CustomTemplate = "TemporarioCheckBox"
        Me.ckbCertMatricula.Location = New System.Drawing.Point(25, 35)
        Me.ckbCertMatricula.Name = "ckbCertMatricula"
        Me.ckbCertMatricula.Size = New System.Drawing.Size(187, 17)
        Me.ckbCertMatricula.TabIndex = 1
        Me.ckbCertMatricula.Text = "- Certidão de matrícula"
        '
        'ckbCertFreq
        '
        Me.ckbCertFreq.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbCertFreq.CustomTemplate = "TemporarioCheckBox"
        Me.ckbCertFreq.Location = New System.Drawing.Point(25, 57)
        Me.ckbCertFreq.Name = "ckbCertFreq"
        Me.ckbCertFreq.Size = New System.Drawing.Size(187, 17)
        Me.ckbCertFreq.TabIndex = 1
        Me.ckbCertFreq.Text = "- Certidão de frequência"
        '
        'ckbRegistoAvaliacao
        '
        Me.ckbRegistoAvaliacao.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbRegistoAvaliacao.CustomTemplate = "TemporarioCheckBox"
        Me.ckbRegistoAvaliacao.Location = New System.Drawing.Point(25, 80)
        Me.ckbRegistoAvaliacao.Name = "ckbRegistoAvaliacao"
        Me.ckbRegistoAvaliacao.Size = New System.Drawing.Size(187, 17)
        Me.ckbRegistoAvaliacao.TabIndex = 1
        Me.ckbRegistoAvaliacao.Text = "- Registo de avaliação"
        '
        'ckbBoletimTransferencia
        '
        Me.ckbBoletimTransferencia.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbBoletimTransferencia.CustomTemplate = "TemporarioCheckBox"
        Me.ckbBoletimTransferencia.Location = New System.Drawing.Point(25, 102)
        Me.ckbBoletimTransferencia.Name = "ckbBoletimTransferencia"
        Me.ckbBoletimTransferencia.Size = New System.Drawing.Size(187, 17)
        Me.ckbBoletimTransferencia.TabIndex = 1
        Me.ckbBoletimTransferencia.Text = "- Boletim de transferência"
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(9, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(203, 17)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Observações"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtObservacoes
        '
        Me.txtObservacoes.AllowDrag = False
        Me.txtObservacoes.Location = New System.Drawing.Point(12, 150)
        Me.txtObservacoes.Multiline = True
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.Size = New System.Drawing.Size(286, 88)
        Me.txtObservacoes.TabIndex = 2
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 246)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(203, 17)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Data de entrega prevista"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dtpDataPrevista
        '
        Me.dtpDataPrevista.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.dtpDataPrevista.CustomFormat = ""
        Me.dtpDataPrevista.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpDataPrevista.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Short
        Me.dtpDataPrevista.Location = New System.Drawing.Point(25, 273)
        Me.dtpDataPrevista.Name = "dtpDataPrevista"
        Me.dtpDataPrevista.Size = New System.Drawing.Size(114, 21)
        Me.dtpDataPrevista.TabIndex = 3
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbtDoc)
        Me.GroupBox1.Controls.Add(Me.rbtPDF)
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(12, 300)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(286, 50)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Formato"
        '
        'rbtDoc
        '
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(157, 17)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 1
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(54, 17)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom  _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(273, 483)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtNome)
        Me.GroupBox2.Controls.Add(Me.txtParentesco)
        Me.GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.Black
        Me.GroupBox2.Location = New System.Drawing.Point(12, 355)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(286, 117)
        Me.GroupBox2.TabIndex = 5
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Caso não esteja matriculado, indicar"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(8, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(203, 17)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Nome requerente"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(8, 17)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(203, 17)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Parentesco do requerente"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNome
        '
        Me.txtNome.AllowDrag = False
        Me.txtNome.Location = New System.Drawing.Point(11, 85)
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Size = New System.Drawing.Size(265, 20)
        Me.txtNome.TabIndex = 0
        '
        'txtParentesco
        '
        Me.txtParentesco.AllowDrag = False
        Me.txtParentesco.Location = New System.Drawing.Point(11, 37)
        Me.txtParentesco.Name = "txtParentesco"
        Me.txtParentesco.Size = New System.Drawing.Size(265, 20)
        Me.txtParentesco.TabIndex = 0
        '
        'JOpcoesAO23
        '
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.dtpDataPrevista)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtObservacoes)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ckbBoletimTransferencia)
        Me.Controls.Add(Me.ckbRegistoAvaliacao)
        Me.Controls.Add(Me.ckbCertFreq)
        Me.Controls.Add(Me.ckbCertMatricula)
        Me.Controls.Add(Me.Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(309, 517)
        Me.Text = "Opções"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

End Sub
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ckbCertMatricula As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbCertFreq As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbRegistoAvaliacao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckbBoletimTransferencia As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtObservacoes As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents dtpDataPrevista As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtNome As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtParentesco As Gizmox.WebGUI.Forms.TextBox
End Class
