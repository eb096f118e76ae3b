<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BarraImpressoesBasico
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FlowLayoutPanel1 = New Gizmox.WebGUI.Forms.FlowLayoutPanel
        Me.btListagemReports = New Gizmox.WebGUI.Forms.Button
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.FlowLayoutPanel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(960, 23)
        Me.FlowLayoutPanel1.TabIndex = 0
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'btListagemReports
        '
        Me.btListagemReports.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btListagemReports.BackColor = System.Drawing.Color.White
        Me.btListagemReports.CustomTemplate = "BtImprime_Style"
        Me.btListagemReports.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btListagemReports.ForeColor = System.Drawing.Color.Blue
        Me.btListagemReports.Location = New System.Drawing.Point(6, -1)
        Me.btListagemReports.Name = "btListagemReports"
        Me.btListagemReports.Size = New System.Drawing.Size(25, 25)
        Me.btListagemReports.TabIndex = 1
        Me.btListagemReports.Text = "?"
        Me.ToolTip1.SetToolTip(Me.btListagemReports, "Ver Listagem de Relatórios")
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.btListagemReports)
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Left
        Me.Panel1.Location = New System.Drawing.Point(963, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(31, 23)
        Me.Panel1.TabIndex = 2
        '
        'BarraImpressoesBasico
        '
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Controls.Add(Me.Panel1)
        Me.CustomTemplate = "BarraImpressao"
        Me.Size = New System.Drawing.Size(992, 23)
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents FlowLayoutPanel1 As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Private WithEvents btListagemReports As Gizmox.WebGUI.Forms.Button
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel

End Class
