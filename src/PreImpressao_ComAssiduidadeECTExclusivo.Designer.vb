<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ComAssiduidadeECTExclusivo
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
        Me.rbtnApenas = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton
        Dim _GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        _GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox
        _GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        '_GroupBox2
        '
        _GroupBox2.Controls.Add(Me.rbtnApenas)
        _GroupBox2.Controls.Add(Me.rbtnNao)
        _GroupBox2.Controls.Add(Me.rbtnSim)
        _GroupBox2.CustomTemplate = "TemporarioTitulo"
        _GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        _GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        _GroupBox2.ForeColor = System.Drawing.Color.Blue
        _GroupBox2.Location = New System.Drawing.Point(5, 5)
        _GroupBox2.Name = "GroupBox2"
        _GroupBox2.Size = New System.Drawing.Size(313, 108)
        _GroupBox2.TabIndex = 3
        _GroupBox2.TabStop = False
        _GroupBox2.Text = "Assiduidade"
        '
        'rbtnApenas
        '
        Me.rbtnApenas.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnApenas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnApenas.ForeColor = System.Drawing.Color.Blue
        Me.rbtnApenas.Location = New System.Drawing.Point(29, 46)
        Me.rbtnApenas.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnApenas.Name = "rbtnApenas"
        Me.rbtnApenas.Size = New System.Drawing.Size(175, 24)
        Me.rbtnApenas.TabIndex = 3
        Me.rbtnApenas.Tag = "2"
        Me.rbtnApenas.Text = "Apenas estágio (ECT)"
        '
        'rbtnNao
        '
        Me.rbtnNao.Checked = True
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(29, 18)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(134, 24)
        Me.rbtnNao.TabIndex = 3
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Apenas aulas"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(29, 76)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(157, 24)
        Me.rbtnSim.TabIndex = 2
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Global (aulas e ECT)"
        '
        'PreImpressao_ComAssiduidadeECTExclusivo
        '
        Me.Controls.Add(_GroupBox2)
        Me.Size = New System.Drawing.Size(328, 118)
        _GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnApenas As Gizmox.WebGUI.Forms.RadioButton

End Class
