<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JShowFile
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
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.lblDescarregar = New Gizmox.WebGUI.Forms.LinkLabel()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 25)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(966, 475)
        Me.Panel2.TabIndex = 0
        '
        'lblDescarregar
        '
        Me.lblDescarregar.ClientMode = False
        Me.lblDescarregar.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.lblDescarregar.Dock = Gizmox.WebGUI.Forms.DockStyle.Right
        Me.lblDescarregar.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDescarregar.LinkColor = System.Drawing.Color.Blue
        Me.lblDescarregar.Location = New System.Drawing.Point(870, 0)
        Me.lblDescarregar.Name = "lblDescarregar"
        Me.lblDescarregar.Size = New System.Drawing.Size(96, 25)
        Me.lblDescarregar.TabIndex = 0
        Me.lblDescarregar.TabStop = True
        Me.lblDescarregar.Text = "DESCARREGAR"
        Me.lblDescarregar.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lblDescarregar)
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(966, 25)
        Me.Panel1.TabIndex = 1
        '
        'JShowFile
        '
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedSingle
        Me.Size = New System.Drawing.Size(966, 500)
        Me.Text = "Ficheiro"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblDescarregar As Gizmox.WebGUI.Forms.LinkLabel
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel

End Class
