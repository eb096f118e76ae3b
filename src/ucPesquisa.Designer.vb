<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucPesquisa
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the component model
	'It can be modified using the component model.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
        Me.btnApagar = New Gizmox.WebGUI.Forms.Button()
        Me.btnPesquisa = New Gizmox.WebGUI.Forms.Button()
        Me.txtPesquisa = New EnsinoBasico.WaterMarkTextBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.SuspendLayout()
        '
        'btnApagar
        '
        Me.btnApagar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnApagar.CustomTemplate = "BtLimpar Size22"
        Me.btnApagar.Location = New System.Drawing.Point(414, 1)
        Me.btnApagar.Name = "btnApagar"
        Me.btnApagar.Size = New System.Drawing.Size(22, 22)
        Me.btnApagar.TabIndex = 3
        Me.btnApagar.Text = "X"
        Me.ToolTip1.SetToolTip(Me.btnApagar, "Limpar pesquisa")
        '
        'btnPesquisa
        '
        Me.btnPesquisa.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnPesquisa.CustomTemplate = "BtPesquisar Size22"
        Me.btnPesquisa.Location = New System.Drawing.Point(387, 1)
        Me.btnPesquisa.Name = "btnPesquisa"
        Me.btnPesquisa.Size = New System.Drawing.Size(22, 22)
        Me.btnPesquisa.TabIndex = 2
        Me.btnPesquisa.Text = "P"
        Me.ToolTip1.SetToolTip(Me.btnPesquisa, "Pesquisar")
        '
        'txtPesquisa
        '
        Me.txtPesquisa.AllowDrag = False
        Me.txtPesquisa.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtPesquisa.Location = New System.Drawing.Point(0, 2)
        Me.txtPesquisa.Message = "Pesquisar"
        Me.txtPesquisa.Name = "txtPesquisa"
        Me.txtPesquisa.Size = New System.Drawing.Size(384, 20)
        Me.txtPesquisa.TabIndex = 1
        Me.txtPesquisa.WatermarkForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(109, Byte), Integer), CType(CType(109, Byte), Integer))
        '
        'ucPesquisa
        '
        Me.Controls.Add(Me.txtPesquisa)
        Me.Controls.Add(Me.btnPesquisa)
        Me.Controls.Add(Me.btnApagar)
        Me.Size = New System.Drawing.Size(437, 24)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnApagar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents btnPesquisa As Gizmox.WebGUI.Forms.Button
    Friend WithEvents txtPesquisa As EnsinoBasico.WaterMarkTextBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip

End Class
