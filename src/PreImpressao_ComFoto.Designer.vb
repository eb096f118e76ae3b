<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ComFoto
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.rbtSemFoto = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtComFoto = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbtSemFoto
        '
        Me.rbtSemFoto.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtSemFoto.Checked = True
        Me.rbtSemFoto.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtSemFoto.ForeColor = System.Drawing.Color.Blue
        Me.rbtSemFoto.Location = New System.Drawing.Point(51, 24)
        Me.rbtSemFoto.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtSemFoto.Name = "rbtSemFoto"
        Me.rbtSemFoto.Size = New System.Drawing.Size(97, 24)
        Me.rbtSemFoto.TabIndex = 0
        Me.rbtSemFoto.Tag = "1"
        Me.rbtSemFoto.Text = "Sem fotografia"
        '
        'rbtComFoto
        '
        Me.rbtComFoto.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtComFoto.ForeColor = System.Drawing.Color.Blue
        Me.rbtComFoto.Location = New System.Drawing.Point(176, 24)
        Me.rbtComFoto.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtComFoto.Name = "rbtComFoto"
        Me.rbtComFoto.Size = New System.Drawing.Size(103, 24)
        Me.rbtComFoto.TabIndex = 1
        Me.rbtComFoto.Tag = "2"
        Me.rbtComFoto.Text = "Com fotografia"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtSemFoto)
        Me.gbFormato.Controls.Add(Me.rbtComFoto)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(5, 5)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Fotografia"
        '
        'PreImpressao_ComFoto
        '
        Me.Controls.Add(Me.gbFormato)
        Me.Location = New System.Drawing.Point(5, 5)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtSemFoto As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtComFoto As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox

End Class
