<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCodPostal
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox WebGUI (Windows) Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btnCodigoPostal = New Gizmox.WebGUI.Forms.Button()
        Me.txtLocalidade = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtCodPostal3 = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtCodPostal4 = New Gizmox.WebGUI.Forms.TextBox()
        Me.lblSeparadorCP = New Gizmox.WebGUI.Forms.Label()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Dim lblCodPostal As Gizmox.WebGUI.Forms.Label
        lblCodPostal = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'lblCodPostal
        '
        lblCodPostal.CustomTemplate = "TemporarioLegendas"
        lblCodPostal.Enabled = False
        lblCodPostal.ForeColor = System.Drawing.Color.Blue
        lblCodPostal.Location = New System.Drawing.Point(0, -3)
        lblCodPostal.Name = "lblCodPostal"
        lblCodPostal.Size = New System.Drawing.Size(72, 24)
        lblCodPostal.TabIndex = 0
        lblCodPostal.Text = "Código postal"
        lblCodPostal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnCodigoPostal
        '
        Me.btnCodigoPostal.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnCodigoPostal.BackColor = System.Drawing.Color.White
        Me.btnCodigoPostal.CustomTemplate = "BtInterrogacao"
        Me.btnCodigoPostal.Enabled = False
        Me.btnCodigoPostal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCodigoPostal.Location = New System.Drawing.Point(489, 0)
        Me.btnCodigoPostal.Name = "btnCodigoPostal"
        Me.btnCodigoPostal.Size = New System.Drawing.Size(20, 20)
        Me.btnCodigoPostal.TabIndex = 3
        Me.btnCodigoPostal.Text = "?"
        Me.ToolTip1.SetToolTip(Me.btnCodigoPostal, "Selecionar código postal")
        '
        'txtLocalidade
        '
        Me.txtLocalidade.AllowDrag = False
        Me.txtLocalidade.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtLocalidade.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightSteelBlue)
        Me.txtLocalidade.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtLocalidade.Enabled = False
        Me.txtLocalidade.ForeColor = System.Drawing.Color.DimGray
        Me.txtLocalidade.Location = New System.Drawing.Point(142, 0)
        Me.txtLocalidade.Name = "txtLocalidade"
        Me.txtLocalidade.Size = New System.Drawing.Size(341, 20)
        Me.txtLocalidade.TabIndex = 2
        '
        'txtCodPostal3
        '
        Me.txtCodPostal3.AllowDrag = False
        Me.txtCodPostal3.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightSteelBlue)
        Me.txtCodPostal3.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtCodPostal3.Enabled = False
        Me.txtCodPostal3.ForeColor = System.Drawing.Color.DimGray
        Me.txtCodPostal3.Location = New System.Drawing.Point(89, 0)
        Me.txtCodPostal3.Name = "txtCodPostal3"
        Me.txtCodPostal3.Size = New System.Drawing.Size(46, 20)
        Me.txtCodPostal3.TabIndex = 1
        '
        'txtCodPostal4
        '
        Me.txtCodPostal4.AllowDrag = False
        Me.txtCodPostal4.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightSteelBlue)
        Me.txtCodPostal4.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtCodPostal4.Enabled = False
        Me.txtCodPostal4.ForeColor = System.Drawing.Color.DimGray
        Me.txtCodPostal4.Location = New System.Drawing.Point(0, 0)
        Me.txtCodPostal4.Name = "txtCodPostal4"
        Me.txtCodPostal4.Size = New System.Drawing.Size(79, 20)
        Me.txtCodPostal4.TabIndex = 0
        '
        'lblSeparadorCP
        '
        Me.lblSeparadorCP.CustomTemplate = "TemporarioLegendasCenter"
        Me.lblSeparadorCP.ForeColor = System.Drawing.Color.Blue
        Me.lblSeparadorCP.Location = New System.Drawing.Point(79, -3)
        Me.lblSeparadorCP.Name = "lblSeparadorCP_Pai"
        Me.lblSeparadorCP.Size = New System.Drawing.Size(10, 23)
        Me.lblSeparadorCP.TabIndex = 0
        Me.lblSeparadorCP.Text = "-"
        Me.lblSeparadorCP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendasCenterItalicSmall"
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 21)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "'Enter' nos campos do código postal para validar" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'ucCodPostal
        '
        Me.Controls.Add(Me.txtCodPostal3)
        Me.Controls.Add(Me.txtCodPostal4)
        Me.Controls.Add(Me.btnCodigoPostal)
        Me.Controls.Add(Me.txtLocalidade)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblSeparadorCP)
        Me.CustomTemplate = "LblAviso"
        Me.Size = New System.Drawing.Size(513, 38)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents txtLocalidade As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtCodPostal3 As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtCodPostal4 As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents btnCodigoPostal As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblSeparadorCP As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label

End Class
