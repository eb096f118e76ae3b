<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PreImpressao_OrdenaNomeProcesso
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <Global.System.Diagnostics.DebuggerNonUserCode()> _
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
    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbProcesso = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbNome = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbProcesso)
        GroupBox2.Controls.Add(Me.rbNome)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Ordenar"
        '
        'rbProcesso
        '
        Me.rbProcesso.AutoSize = True
        Me.rbProcesso.Checked = True
        Me.rbProcesso.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbProcesso.Location = New System.Drawing.Point(13, 27)
        Me.rbProcesso.Name = "rbProcesso"
        Me.rbProcesso.Size = New System.Drawing.Size(68, 17)
        Me.rbProcesso.TabIndex = 1
        Me.rbProcesso.Text = "Processo"
        '
        'rbNome
        '
        Me.rbNome.AutoSize = True
        Me.rbNome.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbNome.Location = New System.Drawing.Point(113, 27)
        Me.rbNome.Name = "rbNome"
        Me.rbNome.Size = New System.Drawing.Size(52, 17)
        Me.rbNome.TabIndex = 0
        Me.rbNome.Text = "Nome"
        '
        'PreImpressao_OrdenaNomeProcesso
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.Text = "PreImpressao_MesAno"
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rbProcesso As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbNome As Gizmox.WebGUI.Forms.RadioButton
End Class
