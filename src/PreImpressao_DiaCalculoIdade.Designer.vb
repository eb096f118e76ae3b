<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DiaCalculoIdade
    Inherits Gizmox.WebGUI.Forms.UserControl

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

      Private WithEvents rbtnQuinzeSetembro As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnUmSetembro As Gizmox.WebGUI.Forms.RadioButton

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtnQuinzeSetembro = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnUmSetembro = New Gizmox.WebGUI.Forms.RadioButton()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "LegendasFonteECor"
        Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(14, 24)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(73, 23)
        Label1.TabIndex = 5
        Label1.Text = "Restantes:"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Label1)
        GroupBox2.Controls.Add(Me.rbtnQuinzeSetembro)
        GroupBox2.Controls.Add(Me.rbtnUmSetembro)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Cálculo da idade (Pré e 1º Ciclo 31 Dezembro)"
        '
        'rbtnQuinzeSetembro
        '
        Me.rbtnQuinzeSetembro.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnQuinzeSetembro.ForeColor = System.Drawing.Color.Blue
        Me.rbtnQuinzeSetembro.Location = New System.Drawing.Point(203, 24)
        Me.rbtnQuinzeSetembro.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnQuinzeSetembro.Name = "rbtnQuinzeSetembro"
        Me.rbtnQuinzeSetembro.Size = New System.Drawing.Size(89, 24)
        Me.rbtnQuinzeSetembro.TabIndex = 3
        Me.rbtnQuinzeSetembro.Tag = "2"
        Me.rbtnQuinzeSetembro.Text = "15 Setembro"
        '
        'rbtnUmSetembro
        '
        Me.rbtnUmSetembro.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnUmSetembro.Checked = True
        Me.rbtnUmSetembro.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnUmSetembro.ForeColor = System.Drawing.Color.Blue
        Me.rbtnUmSetembro.Location = New System.Drawing.Point(100, 24)
        Me.rbtnUmSetembro.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnUmSetembro.Name = "rbtnUmSetembro"
        Me.rbtnUmSetembro.Size = New System.Drawing.Size(81, 24)
        Me.rbtnUmSetembro.TabIndex = 2
        Me.rbtnUmSetembro.Tag = "1"
        Me.rbtnUmSetembro.Text = "1 Setembro"
        '
        'PreImpressao_DiaCalculoIdade
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
