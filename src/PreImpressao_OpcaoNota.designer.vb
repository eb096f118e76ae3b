<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PreImpressao_OpcaoNota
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
        Me.rbtOficiais = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtInternas = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbMoral = New Gizmox.WebGUI.Forms.GroupBox()
        Me.gbMoral.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbtOficiais
        '
        Me.rbtOficiais.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtOficiais.Checked = True
        Me.rbtOficiais.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtOficiais.ForeColor = System.Drawing.Color.Blue
        Me.rbtOficiais.Location = New System.Drawing.Point(73, 24)
        Me.rbtOficiais.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtOficiais.Name = "rbtOficiais"
        Me.rbtOficiais.Size = New System.Drawing.Size(75, 24)
        Me.rbtOficiais.TabIndex = 0
        Me.rbtOficiais.Tag = "1"
        Me.rbtOficiais.Text = "Oficiais"
        '
        'rbtInternas
        '
        Me.rbtInternas.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtInternas.ForeColor = System.Drawing.Color.Blue
        Me.rbtInternas.Location = New System.Drawing.Point(176, 24)
        Me.rbtInternas.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtInternas.Name = "rbtInternas"
        Me.rbtInternas.Size = New System.Drawing.Size(75, 24)
        Me.rbtInternas.TabIndex = 1
        Me.rbtInternas.Tag = "2"
        Me.rbtInternas.Text = "Internas"
        '
        'gbMoral
        '
        Me.gbMoral.Controls.Add(Me.rbtOficiais)
        Me.gbMoral.Controls.Add(Me.rbtInternas)
        Me.gbMoral.CustomTemplate = "TemporarioTitulo"
        Me.gbMoral.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbMoral.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbMoral.ForeColor = System.Drawing.Color.Blue
        Me.gbMoral.Location = New System.Drawing.Point(5, 5)
        Me.gbMoral.Name = "gbMoral"
        Me.gbMoral.Size = New System.Drawing.Size(313, 60)
        Me.gbMoral.TabIndex = 0
        Me.gbMoral.TabStop = False
        Me.gbMoral.Text = "Imprimir notas"
        '
        'PreImpressao_OpcaoNota
        '
        Me.Controls.Add(Me.gbMoral)
        Me.Location = New System.Drawing.Point(5, 5)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gbMoral.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtOficiais As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtInternas As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbMoral As Gizmox.WebGUI.Forms.GroupBox
End Class
