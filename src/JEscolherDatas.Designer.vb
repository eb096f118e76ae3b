<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDatas
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.LbData = New Gizmox.WebGUI.Forms.Label()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.cmbDatas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'LbData
        '
        Me.LbData.CustomTemplate = "TemporarioLegendas"
        Me.LbData.ForeColor = System.Drawing.Color.Blue
        Me.LbData.Location = New System.Drawing.Point(40, 39)
        Me.LbData.Name = "LbData"
        Me.LbData.Size = New System.Drawing.Size(49, 17)
        Me.LbData.TabIndex = 4
        Me.LbData.Text = "Data"
        Me.LbData.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(222, 116)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 27)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'cmbDatas
        '
        Me.cmbDatas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDatas.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbDatas.CustomTemplate = "TemporarioComboBox"
        Me.cmbDatas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDatas.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDatas.Location = New System.Drawing.Point(94, 36)
        Me.cmbDatas.Name = "cmbDatas"
        Me.cmbDatas.Size = New System.Drawing.Size(104, 21)
        Me.cmbDatas.TabIndex = 6
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(51, 73)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(144, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'JEscolherDatas
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.cmbDatas)
        Me.Controls.Add(Me.LbData)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(261, 156)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cmbDatas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents LbData As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
End Class
