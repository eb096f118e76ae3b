<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class PreImpressao_FolhaEmBrancoSeparar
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
        btnInfo = New Gizmox.WebGUI.Forms.Button()
        rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox2
        ' 
        GroupBox2.Controls.Add(btnInfo)
        GroupBox2.Controls.Add(rbtnNao)
        GroupBox2.Controls.Add(rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        GroupBox2.ForeColor = Color.Blue
        GroupBox2.Location = New Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Paginação segura para frente/verso (apenas pdf)"
        ' 
        ' btnInfo
        ' 
        btnInfo.CustomTemplate = "BtnInformation"
        btnInfo.Location = New Point(280, 15)
        btnInfo.Name = "btnInfo"
        btnInfo.Size = New Size(26, 23)
        btnInfo.TabIndex = 4
        ' 
        ' rbtnNao
        ' 
        rbtnNao.Checked = True
        rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnNao.ForeColor = Color.Blue
        rbtnNao.Location = New Point(176, 24)
        rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnNao.Name = "rbtnNao"
        rbtnNao.Size = New Size(75, 24)
        rbtnNao.TabIndex = 3
        rbtnNao.Tag = "2"
        rbtnNao.Text = "Não"
        ' 
        ' rbtnSim
        ' 
        rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(Color.Empty)
        rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        rbtnSim.ForeColor = Color.Blue
        rbtnSim.Location = New Point(73, 24)
        rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        rbtnSim.Name = "rbtnSim"
        rbtnSim.Size = New Size(75, 24)
        rbtnSim.TabIndex = 2
        rbtnSim.Tag = "1"
        rbtnSim.Text = "Sim"
        ' 
        ' PreImpressao_FolhaEmBrancoSeparar
        ' 
        Controls.Add(GroupBox2)
        Size = New Size(328, 72)
        GroupBox2.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents btnInfo As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
