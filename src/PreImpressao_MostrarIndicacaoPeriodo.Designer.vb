<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_MostrarIndicacaoPeriodo
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents chk1P As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chk2P As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chk3P As Gizmox.WebGUI.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Form Editor.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gb = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chk3P = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chk2P = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chk1P = New Gizmox.WebGUI.Forms.CheckBox()
        Me.gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb
        '
        Me.gb.Controls.Add(Me.chk3P)
        Me.gb.Controls.Add(Me.chk2P)
        Me.gb.Controls.Add(Me.chk1P)
        Me.gb.CustomTemplate = "TemporarioTitulo"
        Me.gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb.ForeColor = System.Drawing.Color.Blue
        Me.gb.Location = New System.Drawing.Point(5, 5)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(313, 60)
        Me.gb.TabIndex = 0
        Me.gb.TabStop = False
        Me.gb.Text = "Mostrar indicação do {0}:"
        '
        'chk3P
        '
        Me.chk3P.AutoSize = True
        Me.chk3P.CustomTemplate = "TemporarioCheckBox"
        Me.chk3P.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk3P.ForeColor = System.Drawing.Color.Blue
        Me.chk3P.Location = New System.Drawing.Point(216, 28)
        Me.chk3P.Name = "chk3P"
        Me.chk3P.Size = New System.Drawing.Size(54, 20)
        Me.chk3P.TabIndex = 2
        Me.chk3P.Text = "3º {0}"
        '
        'chk2P
        '
        Me.chk2P.AutoSize = True
        Me.chk2P.CustomTemplate = "TemporarioCheckBox"
        Me.chk2P.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk2P.ForeColor = System.Drawing.Color.Blue
        Me.chk2P.Location = New System.Drawing.Point(119, 28)
        Me.chk2P.Name = "chk2P"
        Me.chk2P.Size = New System.Drawing.Size(54, 20)
        Me.chk2P.TabIndex = 1
        Me.chk2P.Text = "2º {0}"
        '
        'chk1P
        '
        Me.chk1P.AutoSize = True
        Me.chk1P.CustomTemplate = "TemporarioCheckBox"
        Me.chk1P.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chk1P.ForeColor = System.Drawing.Color.Blue
        Me.chk1P.Location = New System.Drawing.Point(24, 28)
        Me.chk1P.Name = "chk1P"
        Me.chk1P.Size = New System.Drawing.Size(54, 20)
        Me.chk1P.TabIndex = 0
        Me.chk1P.Text = "1º {0}"
        '
        'PreImpressao_MostrarIndicacaoPeriodo
        '
        Me.Controls.Add(Me.gb)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
