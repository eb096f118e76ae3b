<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PreImpressao_Faltas_NotaExame
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        rbtPF = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnFJFICF = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnNExCF = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox1.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(rbtPF)
        GroupBox1.Controls.Add(rbtnFJFICF)
        GroupBox1.Controls.Add(rbtnNExCF)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox1.ForeColor = Color.Blue
        GroupBox1.Location = New Point(5, 5)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(313, 62)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Faltas / Nota exame"
        ' 
        ' rbtPF
        ' 
        rbtPF.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtPF.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtPF.ForeColor = Color.Blue
        rbtPF.Location = New Point(222, 22)
        rbtPF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtPF.Name = "rbtPF"
        rbtPF.Size = New Size(75, 24)
        rbtPF.TabIndex = 3
        rbtPF.Tag = "2"
        rbtPF.Text = "N/PF/CF"
        ' 
        ' rbtnFJFICF
        ' 
        rbtnFJFICF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(Color.Empty)
        rbtnFJFICF.Checked = True
        rbtnFJFICF.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnFJFICF.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtnFJFICF.ForeColor = Color.Blue
        rbtnFJFICF.Location = New Point(26, 22)
        rbtnFJFICF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnFJFICF.Name = "rbtnFJFICF"
        rbtnFJFICF.Size = New Size(75, 24)
        rbtnFJFICF.TabIndex = 2
        rbtnFJFICF.Tag = "1"
        rbtnFJFICF.Text = "FJ/FI/CF"
        ' 
        ' rbtnNExCF
        ' 
        rbtnNExCF.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnNExCF.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        rbtnNExCF.ForeColor = Color.Blue
        rbtnNExCF.Location = New Point(126, 22)
        rbtnNExCF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnNExCF.Name = "rbtnNExCF"
        rbtnNExCF.Size = New Size(75, 24)
        rbtnNExCF.TabIndex = 3
        rbtnNExCF.Tag = "2"
        rbtnNExCF.Text = "N/Ex/CF"
        ' 
        ' PreImpressao_Faltas_NotaExame
        ' 
        Controls.Add(GroupBox1)
        Size = New Size(328, 74)
        GroupBox1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Private WithEvents rbtnFJFICF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNExCF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPF As Gizmox.WebGUI.Forms.RadioButton
End Class
