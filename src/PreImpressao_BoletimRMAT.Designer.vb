Imports Gizmox.WebGUI.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_BoletimRMAT
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.cmbQuestionario = New Gizmox.WebGUI.Forms.ComboBox()
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.cmbQuestionario)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(5, 5)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(313, 60)
        GroupBox4.TabIndex = 4
        GroupBox4.TabStop = False
        GroupBox4.Text = "Usar um questionário específico"
        '
        'cmbQuestionario
        '
        Me.cmbQuestionario.AllowDrag = False
        Me.cmbQuestionario.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbQuestionario.FormattingEnabled = True
        Me.cmbQuestionario.Location = New System.Drawing.Point(14, 23)
        Me.cmbQuestionario.Name = "cmbQuestionario"
        Me.cmbQuestionario.Size = New System.Drawing.Size(285, 21)
        Me.cmbQuestionario.TabIndex = 0
        '
        'PreImpressao_BoletimRMAT
        '
        Me.Controls.Add(GroupBox4)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents cmbQuestionario As Gizmox.WebGUI.Forms.ComboBox
End Class
