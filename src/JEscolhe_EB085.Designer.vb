<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_EB085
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
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.cmb = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtExcel = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkNumHoras = New Gizmox.WebGUI.Forms.CheckBox()
        Me.rbtSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnRodapeNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnRodapeSim = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox3 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Me.gbFormato.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btImprimir
        '
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(300, 300)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'cmb
        '
        Me.cmb.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmb.CustomTemplate = "TemporarioComboBox"
        Me.cmb.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmb.ForeColor = System.Drawing.Color.DimGray
        Me.cmb.Location = New System.Drawing.Point(37, 23)
        Me.cmb.Name = "cmb"
        Me.cmb.Size = New System.Drawing.Size(242, 21)
        Me.cmb.TabIndex = 0
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(34, 15)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 2
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtExcel
        '
        Me.rbtExcel.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtExcel.ForeColor = System.Drawing.Color.Blue
        Me.rbtExcel.Location = New System.Drawing.Point(137, 15)
        Me.rbtExcel.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtExcel.Name = "rbtExcel"
        Me.rbtExcel.Size = New System.Drawing.Size(75, 24)
        Me.rbtExcel.TabIndex = 3
        Me.rbtExcel.Tag = "2"
        Me.rbtExcel.Text = "Excel"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtExcel)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(8, 73)
        Me.gbFormato.Margin = New Gizmox.WebGUI.Forms.Padding(8, 13, 1, 1)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 4
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'chkNumHoras
        '
        Me.chkNumHoras.Checked = True
        Me.chkNumHoras.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkNumHoras.CustomTemplate = "TemporarioCheckBox"
        Me.chkNumHoras.ForeColor = System.Drawing.Color.Blue
        Me.chkNumHoras.Location = New System.Drawing.Point(8, 267)
        Me.chkNumHoras.Name = "chkNumHoras"
        Me.chkNumHoras.Size = New System.Drawing.Size(170, 24)
        Me.chkNumHoras.TabIndex = 3
        Me.chkNumHoras.Text = "Validar nº mínimo de horas"
        '
        'rbtSim
        '
        Me.rbtSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtSim.Location = New System.Drawing.Point(34, 16)
        Me.rbtSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtSim.Name = "rbtSim"
        Me.rbtSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtSim.TabIndex = 1
        Me.rbtSim.Tag = "1"
        Me.rbtSim.Text = "Sim"
        '
        'rbtNao
        '
        Me.rbtNao.Checked = True
        Me.rbtNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtNao.Location = New System.Drawing.Point(137, 16)
        Me.rbtNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtNao.Name = "rbtNao"
        Me.rbtNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtNao.TabIndex = 2
        Me.rbtNao.Tag = "2"
        Me.rbtNao.Text = "Não"
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(Me.rbtSim)
        GroupBox3.Controls.Add(Me.rbtNao)
        GroupBox3.CustomTemplate = "TemporarioTitulo"
        GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox3.ForeColor = System.Drawing.Color.Blue
        GroupBox3.Location = New System.Drawing.Point(8, 137)
        GroupBox3.Margin = New Gizmox.WebGUI.Forms.Padding(8, 13, 1, 1)
        GroupBox3.Name = "GroupBox3"
        GroupBox3.Size = New System.Drawing.Size(313, 60)
        GroupBox3.TabIndex = 0
        GroupBox3.TabStop = False
        GroupBox3.Text = "Incluir horas de ECT"
        '
        'rbtnRodapeNao
        '
        Me.rbtnRodapeNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnRodapeNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnRodapeNao.Location = New System.Drawing.Point(137, 16)
        Me.rbtnRodapeNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnRodapeNao.Name = "rbtnRodapeNao"
        Me.rbtnRodapeNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnRodapeNao.TabIndex = 3
        Me.rbtnRodapeNao.Tag = "2"
        Me.rbtnRodapeNao.Text = "Não"
        '
        'rbtnRodapeSim
        '
        Me.rbtnRodapeSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnRodapeSim.Checked = True
        Me.rbtnRodapeSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnRodapeSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnRodapeSim.Location = New System.Drawing.Point(34, 16)
        Me.rbtnRodapeSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnRodapeSim.Name = "rbtnRodapeSim"
        Me.rbtnRodapeSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnRodapeSim.TabIndex = 2
        Me.rbtnRodapeSim.Tag = "1"
        Me.rbtnRodapeSim.Text = "Sim"
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnRodapeNao)
        GroupBox2.Controls.Add(Me.rbtnRodapeSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(8, 201)
        GroupBox2.Margin = New Gizmox.WebGUI.Forms.Padding(8, 13, 1, 1)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Apenas com horas ECT"
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.cmb)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(8, 9)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(313, 60)
        GroupBox1.TabIndex = 1
        GroupBox1.TabStop = False
        GroupBox1.Text = "Mês"
        '
        'JEscolhe_EB085
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(GroupBox1)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(GroupBox3)
        Me.Controls.Add(Me.chkNumHoras)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.btImprimir)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(331, 330)
        Me.Text = "MÊS"
        Me.gbFormato.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button

    Private WithEvents cmb As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtExcel As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents chkNumHoras As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents rbtSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnRodapeNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnRodapeSim As Gizmox.WebGUI.Forms.RadioButton
End Class
