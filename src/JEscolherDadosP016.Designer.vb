<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP016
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
    'It can be modified using the Web Form Designer.  Do not modify it 
    'using the code editor. 
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbModulosX = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbAnoLetivo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(277, 105)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbModulosX
        '
        Me.CkbModulosX.CustomTemplate = "TemporarioCheckBox"
        Me.CkbModulosX.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbModulosX.ForeColor = System.Drawing.Color.Blue
        Me.CkbModulosX.Location = New System.Drawing.Point(19, 18)
        Me.CkbModulosX.Name = "CkbModulosX"
        Me.CkbModulosX.Size = New System.Drawing.Size(305, 24)
        Me.CkbModulosX.TabIndex = 3
        Me.CkbModulosX.Text = "Verificar módulos apenas dos alunos com situação 'X'"
        '
        'CkbAnoLetivo
        '
        Me.CkbAnoLetivo.CustomTemplate = "TemporarioCheckBox"
        Me.CkbAnoLetivo.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbAnoLetivo.ForeColor = System.Drawing.Color.Blue
        Me.CkbAnoLetivo.Location = New System.Drawing.Point(19, 47)
        Me.CkbAnoLetivo.Name = "CkbAnoLetivo"
        Me.CkbAnoLetivo.Size = New System.Drawing.Size(284, 24)
        Me.CkbAnoLetivo.TabIndex = 4
        Me.CkbAnoLetivo.Text = "Apenas corrente ano letivo"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(19, 77)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(284, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Gerar ficheiro em Excel"
        '
        'JEscolherDadosP016
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.[Single]
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.CkbAnoLetivo)
        Me.Controls.Add(Me.CkbModulosX)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(331, 142)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbModulosX As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbAnoLetivo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
End Class
