<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_NivelEnsino
    Inherits Gizmox.WebGUI.Forms.UserControl

    'Usercontrol overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer


    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chklstNiveis = New Gizmox.WebGUI.Forms.CheckedListBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'chklstNiveis
        '
        Me.chklstNiveis.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.chklstNiveis.CheckOnClick = True
        Me.chklstNiveis.CustomTemplate = "CheckedListBox"
        Me.chklstNiveis.Location = New System.Drawing.Point(13, 21)
        Me.chklstNiveis.Name = "chklstNiveis"
        Me.chklstNiveis.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiExtended
        Me.chklstNiveis.Size = New System.Drawing.Size(284, 116)
        Me.chklstNiveis.TabIndex = 0
        '
        'GroupBox2
        '
        GroupBox2.Anchor = CType((((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        GroupBox2.Controls.Add(Me.chklstNiveis)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 153)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Níveis de ensino"
        '
        'PreImpressao_NivelEnsino
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 165)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub


    Private WithEvents chklstNiveis As Gizmox.WebGUI.Forms.CheckedListBox
End Class
