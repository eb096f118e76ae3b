<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JCopiarTextoManual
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
        Me.txt = New Gizmox.WebGUI.Forms.TextBox
        Me.SuspendLayout()
        '
        'txt
        '
        Me.txt.AllowDrag = False
        Me.txt.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txt.Location = New System.Drawing.Point(12, 12)
        Me.txt.Multiline = True
        Me.txt.Name = "txt"
        Me.txt.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txt.Size = New System.Drawing.Size(358, 161)
        Me.txt.TabIndex = 0
        '
        'JCopiarTextoManual
        '
        Me.Controls.Add(Me.txt)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(382, 194)
        Me.Text = "Copiar texto selecionado"
        Me.CustomTemplate = "PopUpMove"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txt As Gizmox.WebGUI.Forms.TextBox
End Class
