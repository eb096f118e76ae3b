<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP004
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbEscalao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNEE = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkRepetente = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbt1Set = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt15Set = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtAtual = New Gizmox.WebGUI.Forms.RadioButton()
        Me.chkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", CType(8.25!, Single), System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(227, 282)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbEscalao
        '
        Me.CkbEscalao.CustomTemplate = "TemporarioCheckBox"
        Me.CkbEscalao.ForeColor = System.Drawing.Color.Blue
        Me.CkbEscalao.Location = New System.Drawing.Point(45, 5)
        Me.CkbEscalao.Name = "CkbEscalao"
        Me.CkbEscalao.Size = New System.Drawing.Size(172, 24)
        Me.CkbEscalao.TabIndex = 4
        Me.CkbEscalao.Text = "Imprimir escalão ASE"
        '
        'chkWord
        '
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(45, 197)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(160, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'chkNEE
        '
        Me.chkNEE.CustomTemplate = "TemporarioCheckBox"
        Me.chkNEE.ForeColor = System.Drawing.Color.Blue
        Me.chkNEE.Location = New System.Drawing.Point(45, 34)
        Me.chkNEE.Name = "chkNEE"
        Me.chkNEE.Size = New System.Drawing.Size(172, 24)
        Me.chkNEE.TabIndex = 4
        Me.chkNEE.Text = "Imprimir indicação NEE"
        '
        'chkRepetente
        '
        Me.chkRepetente.CustomTemplate = "TemporarioCheckBox"
        Me.chkRepetente.ForeColor = System.Drawing.Color.Blue
        Me.chkRepetente.Location = New System.Drawing.Point(45, 60)
        Me.chkRepetente.Name = "chkRepetente"
        Me.chkRepetente.Size = New System.Drawing.Size(175, 24)
        Me.chkRepetente.TabIndex = 4
        Me.chkRepetente.Text = "Imprimir Coluna Repetente"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbt1Set)
        Me.GroupBox1.Controls.Add(Me.rbt15Set)
        Me.GroupBox1.Controls.Add(Me.rbtAtual)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(41, 90)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(172, 96)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calcular idade : "
        '
        'rbt1Set
        '
        Me.rbt1Set.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt1Set.ForeColor = System.Drawing.Color.Blue
        Me.rbt1Set.Location = New System.Drawing.Point(16, 17)
        Me.rbt1Set.Name = "rbt1Set"
        Me.rbt1Set.Size = New System.Drawing.Size(144, 19)
        Me.rbt1Set.TabIndex = 5
        Me.rbt1Set.Text = "1 Setembro"
        '
        'rbt15Set
        '
        Me.rbt15Set.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt15Set.ForeColor = System.Drawing.Color.Blue
        Me.rbt15Set.Location = New System.Drawing.Point(16, 42)
        Me.rbt15Set.Name = "rbt15Set"
        Me.rbt15Set.Size = New System.Drawing.Size(144, 19)
        Me.rbt15Set.TabIndex = 5
        Me.rbt15Set.Text = "15 Setembro"
        '
        'rbtAtual
        '
        Me.rbtAtual.Checked = True
        Me.rbtAtual.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtAtual.ForeColor = System.Drawing.Color.Blue
        Me.rbtAtual.Location = New System.Drawing.Point(16, 66)
        Me.rbtAtual.Name = "rbtAtual"
        Me.rbtAtual.Size = New System.Drawing.Size(143, 21)
        Me.rbtAtual.TabIndex = 5
        Me.rbtAtual.Text = "Data atual"
        '
        'chkTodasTurmas
        '
        Me.chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasTurmas.Location = New System.Drawing.Point(45, 257)
        Me.chkTodasTurmas.Name = "chkTodasTurmas"
        Me.chkTodasTurmas.Size = New System.Drawing.Size(160, 24)
        Me.chkTodasTurmas.TabIndex = 4
        Me.chkTodasTurmas.Text = "Imprimir todas as Turmas"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(45, 227)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(160, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Formato Excel"
        '
        'JEscolherDadosP004
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkTodasTurmas)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.chkRepetente)
        Me.Controls.Add(Me.chkNEE)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbEscalao)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(261, 316)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbEscalao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNEE As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkRepetente As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents rbt1Set As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbt15Set As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbtAtual As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents chkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
End Class
