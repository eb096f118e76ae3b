<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QStringTextBox_Vert
    Inherits InovarMais.Core.Web.UserControlBase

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

    'OBSERVAÇÃO: o procedimento a seguir será exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLegenda = New Gizmox.WebGUI.Forms.Label()
        Me.txtValor = New Gizmox.WebGUI.Forms.TextBox()
        Me.pnlTop = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLegenda
        '
        Me.lblLegenda.CustomTemplate = "LegendasCEduPergunta"
        Me.lblLegenda.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.lblLegenda.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.lblLegenda.Location = New System.Drawing.Point(0, 0)
        Me.lblLegenda.Name = "lblLegenda"
        Me.lblLegenda.Size = New System.Drawing.Size(645, 18)
        Me.lblLegenda.TabIndex = 0
        Me.lblLegenda.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtValor
        '
        Me.txtValor.AllowDrag = False
        Me.txtValor.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.txtValor.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.txtValor.Location = New System.Drawing.Point(0, 18)
        Me.txtValor.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 5, 0)
        Me.txtValor.Multiline = True
        Me.txtValor.Name = "txtValor"
        Me.txtValor.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtValor.Size = New System.Drawing.Size(645, 47)
        Me.txtValor.TabIndex = 1
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblLegenda)
        Me.pnlTop.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(645, 18)
        Me.pnlTop.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, -30)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(645, 8)
        Me.Panel1.TabIndex = 3
        '
        'QStringTextBox_Vert
        '
        Me.Controls.Add(Me.txtValor)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.Panel1)
        Me.Size = New System.Drawing.Size(645, 70)
        Me.pnlTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblLegenda As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtValor As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents pnlTop As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
End Class
