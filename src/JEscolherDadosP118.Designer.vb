<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP118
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
        Me.LbData = New Gizmox.WebGUI.Forms.Label()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.cmbModulos = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbDatas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.txtConteudos = New Gizmox.WebGUI.Forms.TextBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(9, 44)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(46, 23)
        Label1.TabIndex = 3
        Label1.Text = "Módulo"
        '
        'LbData
        '
        Me.LbData.CustomTemplate = "TemporarioLegendas"
        Me.LbData.ForeColor = System.Drawing.Color.Blue
        Me.LbData.Location = New System.Drawing.Point(410, 44)
        Me.LbData.Name = "LbData"
        Me.LbData.Size = New System.Drawing.Size(46, 23)
        Me.LbData.TabIndex = 4
        Me.LbData.Text = "Data"
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(536, 331)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'cmbModulos
        '
        Me.cmbModulos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbModulos.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbModulos.CustomTemplate = "TemporarioComboBox"
        Me.cmbModulos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbModulos.ForeColor = System.Drawing.Color.DimGray
        Me.cmbModulos.Location = New System.Drawing.Point(55, 41)
        Me.cmbModulos.Name = "cmbModulos"
        Me.cmbModulos.Size = New System.Drawing.Size(338, 21)
        Me.cmbModulos.TabIndex = 5
        '
        'cmbDatas
        '
        Me.cmbDatas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDatas.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbDatas.CustomTemplate = "TemporarioComboBox"
        Me.cmbDatas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatas.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDatas.Location = New System.Drawing.Point(456, 41)
        Me.cmbDatas.Name = "cmbDatas"
        Me.cmbDatas.Size = New System.Drawing.Size(96, 21)
        Me.cmbDatas.TabIndex = 6
        '
        'txtConteudos
        '
        Me.txtConteudos.AllowDrag = False
        Me.txtConteudos.Location = New System.Drawing.Point(4, 20)
        Me.txtConteudos.MaxLength = 1000
        Me.txtConteudos.Multiline = True
        Me.txtConteudos.Name = "txtConteudos"
        Me.txtConteudos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtConteudos.Size = New System.Drawing.Size(533, 197)
        Me.txtConteudos.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtConteudos)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(9, 77)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(543, 223)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Conteúdos lecionados :  "
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(9, 303)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(120, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'JEscolherDadosP118
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.cmbDatas)
        Me.Controls.Add(Me.cmbModulos)
        Me.Controls.Add(Me.LbData)
        Me.Controls.Add(Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(566, 363)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cmbModulos As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents cmbDatas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents LbData As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtConteudos As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
End Class
