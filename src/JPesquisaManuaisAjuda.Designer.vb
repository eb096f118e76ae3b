<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JPesquisaManuaisAjuda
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
        Me.pma1 = New ManuaisAjuda.Forms.PesquisarManuaisAjuda
        Me.btConfigurarCKW = New Gizmox.WebGUI.Forms.Button
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.SuspendLayout()
        '
        'pma1
        '
        Me.pma1.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.Disable
        Me.pma1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pma1.Location = New System.Drawing.Point(0, 0)
        Me.pma1.Name = "pma1"
        Me.pma1.Size = New System.Drawing.Size(923, 491)
        Me.pma1.TabIndex = 0
        '
        'btConfigurarCKW
        '
        Me.btConfigurarCKW.CustomTemplate = "BtConfigurar_Style"
        Me.btConfigurarCKW.Location = New System.Drawing.Point(725, 4)
        Me.btConfigurarCKW.Name = "btConfigurarCKW"
        Me.btConfigurarCKW.Size = New System.Drawing.Size(25, 25)
        Me.btConfigurarCKW.TabIndex = 1
        Me.btConfigurarCKW.Text = "C"
        Me.ToolTip1.SetToolTip(Me.btConfigurarCKW, "Configurar palavras-chave")
        '
        'JPesquisaManuaisAjuda
        '
        Me.Controls.Add(Me.btConfigurarCKW)
        Me.Controls.Add(Me.pma1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedToolWindow
        Me.Size = New System.Drawing.Size(923, 491)
        Me.Text = "AJUDA: pesquisa de recursos (manuais e outros)"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pma1 As ManuaisAjuda.Forms.PesquisarManuaisAjuda
    Friend WithEvents btConfigurarCKW As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
