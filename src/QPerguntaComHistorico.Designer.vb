<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QPerguntaComHistorico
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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlLeft = New Gizmox.WebGUI.Forms.Panel
        Me.btnHistorico = New Gizmox.WebGUI.Forms.Button
        Me.pnlMain = New Gizmox.WebGUI.Forms.Panel
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.pnlLeft.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlLeft
        '
        Me.pnlLeft.Controls.Add(Me.btnHistorico)
        Me.pnlLeft.Dock = Gizmox.WebGUI.Forms.DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(712, 0)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Size = New System.Drawing.Size(30, 24)
        Me.pnlLeft.TabIndex = 0
        '
        'btnHistorico
        '
        Me.btnHistorico.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right
        Me.btnHistorico.CustomTemplate = "BtnInfoCEdu"
        Me.btnHistorico.Location = New System.Drawing.Point(4, 2)
        Me.btnHistorico.Name = "btnHistorico"
        Me.btnHistorico.Size = New System.Drawing.Size(20, 20)
        Me.btnHistorico.TabIndex = 0
        Me.btnHistorico.Text = "i"
        Me.ToolTip1.SetToolTip(Me.btnHistorico, "Histórico de alterações")
        '
        'pnlMain
        '
        Me.pnlMain.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlMain.Location = New System.Drawing.Point(0, 0)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Size = New System.Drawing.Size(712, 24)
        Me.pnlMain.TabIndex = 1
        '
        'QPerguntaComHistorico
        '
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlLeft)
        Me.Size = New System.Drawing.Size(742, 24)
        Me.pnlLeft.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlLeft As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btnHistorico As Gizmox.WebGUI.Forms.Button
    Friend WithEvents pnlMain As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
