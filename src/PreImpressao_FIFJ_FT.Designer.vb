<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PreImpressao_FIFJ_FT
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
        rbtnFJFI = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnFT = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(rbtnFJFI)
        GroupBox2.Controls.Add(rbtnFT)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.ForeColor = Color.Blue
        GroupBox2.Location = New Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Faltas"
        ' 
        ' rbtnFJFI
        ' 
        rbtnFJFI.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(Color.Empty)
        rbtnFJFI.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnFJFI.ForeColor = Color.Blue
        rbtnFJFI.Location = New Point(176, 24)
        rbtnFJFI.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnFJFI.Name = "rbtnFJFI"
        rbtnFJFI.Size = New Size(75, 24)
        rbtnFJFI.TabIndex = 3
        rbtnFJFI.Tag = "2"
        rbtnFJFI.Text = "FJ/FI"
        ' 
        ' rbtnFT
        ' 
        rbtnFT.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(Color.Empty)
        rbtnFT.Checked = True
        rbtnFT.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnFT.ForeColor = Color.Blue
        rbtnFT.Location = New Point(73, 24)
        rbtnFT.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnFT.Name = "rbtnFT"
        rbtnFT.Size = New Size(75, 24)
        rbtnFT.TabIndex = 2
        rbtnFT.Tag = "1"
        rbtnFT.Text = "FT"
        ' 
        ' PreImpressao_FIFJ_FT
        ' 
        Controls.Add(GroupBox2)
        Size = New Size(328, 74)
        GroupBox2.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Private WithEvents rbtnFJFI As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnFT As Gizmox.WebGUI.Forms.RadioButton
End Class
