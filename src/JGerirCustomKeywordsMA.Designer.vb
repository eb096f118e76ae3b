<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JGerirCustomKeywordsMA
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
    Private Sub InitializeComponent()
        Me.gck1 = New ManuaisAjuda.Forms.GerirCustomKeywords
        Me.btGravar = New Gizmox.WebGUI.Forms.Button
        Me.SuspendLayout()
        '
        'gck1
        '
        Me.gck1.Anchor = ((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right
        Me.gck1.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.Disable
        Me.gck1.Location = New System.Drawing.Point(0, 0)
        Me.gck1.MinimumSize = New System.Drawing.Size(700, 250)
        Me.gck1.Name = "gck1"
        Me.gck1.Size = New System.Drawing.Size(923, 528)
        Me.gck1.TabIndex = 0
        '
        'btGravar
        '
        Me.btGravar.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btGravar.CustomTemplate = "BtGravarGrandeInativo"
        Me.btGravar.Location = New System.Drawing.Point(839, 497)
        Me.btGravar.Name = "btGravar"
        Me.btGravar.Size = New System.Drawing.Size(72, 29)
        Me.btGravar.TabIndex = 1
        Me.btGravar.Text = "Gravar"
        '
        'JGerirCustomKeywordsMA
        '
        Me.Controls.Add(Me.btGravar)
        Me.Controls.Add(Me.gck1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedToolWindow
        Me.Size = New System.Drawing.Size(923, 532)
        Me.Text = "Gerir palavras-chave"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents gck1 As ManuaisAjuda.Forms.GerirCustomKeywords
    Friend WithEvents btGravar As Gizmox.WebGUI.Forms.Button
End Class
