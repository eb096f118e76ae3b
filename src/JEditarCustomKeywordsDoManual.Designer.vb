<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEditarCustomKeywordsDoManual
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Visual Basic Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Visual Basic Form Designer
    'It can be modified using the Visual Basic Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btGravar = New Gizmox.WebGUI.Forms.Button
        Me.eck1 = New ManuaisAjuda.Forms.EditarCustomKeywords
        Me.SuspendLayout()
        '
        'btGravar
        '
        Me.btGravar.CustomTemplate = "BtGravarGrandeInativo"
        Me.btGravar.Location = New System.Drawing.Point(329, 386)
        Me.btGravar.Name = "btGravar"
        Me.btGravar.Size = New System.Drawing.Size(72, 29)
        Me.btGravar.TabIndex = 1
        Me.btGravar.Text = "Gravar"
        '
        'eck1
        '
        Me.eck1.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.Disable
        Me.eck1.Location = New System.Drawing.Point(0, 0)
        Me.eck1.MinimumSize = New System.Drawing.Size(413, 386)
        Me.eck1.Name = "eck1"
        Me.eck1.Size = New System.Drawing.Size(413, 386)
        Me.eck1.TabIndex = 0
        '
        'JEditarCustomKeywordsDoManual
        '
        Me.Controls.Add(Me.btGravar)
        Me.Controls.Add(Me.eck1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedToolWindow
        Me.MinimumSize = New System.Drawing.Size(413, 410)
        Me.Size = New System.Drawing.Size(413, 427)
        Me.Text = "JEditarCKManual"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents eck1 As ManuaisAjuda.Forms.EditarCustomKeywords
    Friend WithEvents btGravar As Gizmox.WebGUI.Forms.Button
End Class
