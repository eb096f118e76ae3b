<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_OrdenaNomeProcessoNumero
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox.WebGUI.Forms 
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbNumero = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbProcesso = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbNome = New Gizmox.WebGUI.Forms.RadioButton()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.rbNumero)
        GroupBox1.Controls.Add(Me.rbProcesso)
        GroupBox1.Controls.Add(Me.rbNome)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(5, 5)
        GroupBox1.Name = "GroupBox2"
        GroupBox1.Size = New System.Drawing.Size(313, 60)
        GroupBox1.TabIndex = 3
        GroupBox1.TabStop = False
        GroupBox1.Text = "Ordenar"
        '
        'rbNumero
        '
        Me.rbNumero.AutoSize = True
        Me.rbNumero.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbNumero.Location = New System.Drawing.Point(197, 27)
        Me.rbNumero.Name = "rbNumero"
        Me.rbNumero.Size = New System.Drawing.Size(95, 17)
        Me.rbNumero.TabIndex = 2
        Me.rbNumero.Text = "Número ordem"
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
        'PreImpressao_OrdenaNomeProcessoNumero
        '
        Me.Controls.Add(GroupBox1)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.Text = "PreImpressao_MesAno"
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents rbNumero As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbProcesso As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbNome As Gizmox.WebGUI.Forms.RadioButton
End Class
