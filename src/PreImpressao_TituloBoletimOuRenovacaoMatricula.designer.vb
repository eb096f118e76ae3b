<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_TituloBoletimOuRenovacaoMatricula
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtBoletim = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtRenovacao = New Gizmox.WebGUI.Forms.RadioButton
        Dim gbTitulo As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        gbTitulo.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbTitulo
        '
        gbTitulo.Controls.Add(Me.rbtBoletim)
        gbTitulo.Controls.Add(Me.rbtRenovacao)
        gbTitulo.CustomTemplate = "TemporarioTitulo"
        gbTitulo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbTitulo.ForeColor = System.Drawing.Color.Blue
        gbTitulo.Location = New System.Drawing.Point(5, 5)
        gbTitulo.Name = "gbTitulo"
        gbTitulo.Size = New System.Drawing.Size(313, 60)
        gbTitulo.TabIndex = 4
        gbTitulo.TabStop = False
        gbTitulo.Text = "Título"
        '
        'rbtBoletim
        '
        Me.rbtBoletim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtBoletim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtBoletim.ForeColor = System.Drawing.Color.Blue
        Me.rbtBoletim.Location = New System.Drawing.Point(21, 24)
        Me.rbtBoletim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtBoletim.Name = "rbtBoletim"
        Me.rbtBoletim.Size = New System.Drawing.Size(128, 24)
        Me.rbtBoletim.TabIndex = 2
        Me.rbtBoletim.Tag = "1"
        Me.rbtBoletim.Text = "Boletim de matrícula"
        '
        'rbtRenovacao
        '
        Me.rbtRenovacao.Checked = True
        Me.rbtRenovacao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtRenovacao.ForeColor = System.Drawing.Color.Blue
        Me.rbtRenovacao.Location = New System.Drawing.Point(156, 24)
        Me.rbtRenovacao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtRenovacao.Name = "rbtRenovacao"
        Me.rbtRenovacao.Size = New System.Drawing.Size(147, 24)
        Me.rbtRenovacao.TabIndex = 3
        Me.rbtRenovacao.Tag = "2"
        Me.rbtRenovacao.Text = "Renovação de matricula"
        '
        'PreImpressao_TituloBoletimOuRenovacaoMatricula
        '
        Me.Controls.Add(gbTitulo)
        Me.Size = New System.Drawing.Size(328, 72)
        gbTitulo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtBoletim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtRenovacao As Gizmox.WebGUI.Forms.RadioButton
End Class
