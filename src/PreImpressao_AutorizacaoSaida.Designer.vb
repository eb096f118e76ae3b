<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PreImpressao_AutorizacaoSaida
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
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbQuais = New Gizmox.WebGUI.Forms.GroupBox()
        Me.chkAlmoco = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkLivre = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkUltimoTempo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAcompanhado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFuros = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkIntervalos = New Gizmox.WebGUI.Forms.CheckBox()
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox4.SuspendLayout()
        Me.gbQuais.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.rbtnSim)
        GroupBox4.Controls.Add(Me.rbtnNao)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(5, 5)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(313, 60)
        GroupBox4.TabIndex = 4
        GroupBox4.TabStop = False
        GroupBox4.Text = "Autorização de saída da escola"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 2
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'rbtnNao
        '
        Me.rbtnNao.Checked = True
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 3
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'gbQuais
        '
        Me.gbQuais.Controls.Add(Me.chkAlmoco)
        Me.gbQuais.Controls.Add(Me.chkLivre)
        Me.gbQuais.Controls.Add(Me.chkUltimoTempo)
        Me.gbQuais.Controls.Add(Me.chkAcompanhado)
        Me.gbQuais.Controls.Add(Me.chkFuros)
        Me.gbQuais.Controls.Add(Me.chkIntervalos)
        Me.gbQuais.CustomTemplate = "TemporarioTitulo"
        Me.gbQuais.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbQuais.ForeColor = System.Drawing.Color.Blue
        Me.gbQuais.Location = New System.Drawing.Point(5, 75)
        Me.gbQuais.Name = "gbQuais"
        Me.gbQuais.Size = New System.Drawing.Size(313, 108)
        Me.gbQuais.TabIndex = 5
        Me.gbQuais.TabStop = False
        Me.gbQuais.Text = "Quais?"
        Me.gbQuais.Visible = False
        '
        'chkAlmoco
        '
        Me.chkAlmoco.Checked = True
        Me.chkAlmoco.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkAlmoco.CustomTemplate = "TemporarioCheckBox"
        Me.chkAlmoco.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAlmoco.ForeColor = System.Drawing.Color.Blue
        Me.chkAlmoco.Location = New System.Drawing.Point(24, 49)
        Me.chkAlmoco.Name = "chkAlmoco"
        Me.chkAlmoco.Size = New System.Drawing.Size(115, 17)
        Me.chkAlmoco.TabIndex = 2
        Me.chkAlmoco.Text = "À hora de almoço"
        '
        'chkLivre
        '
        Me.chkLivre.Checked = True
        Me.chkLivre.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkLivre.CustomTemplate = "TemporarioCheckBox"
        Me.chkLivre.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLivre.ForeColor = System.Drawing.Color.Blue
        Me.chkLivre.Location = New System.Drawing.Point(24, 26)
        Me.chkLivre.Name = "chkLivre"
        Me.chkLivre.Size = New System.Drawing.Size(111, 17)
        Me.chkLivre.TabIndex = 1
        Me.chkLivre.Text = "Livre"
        '
        'chkUltimoTempo
        '
        Me.chkUltimoTempo.Checked = True
        Me.chkUltimoTempo.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkUltimoTempo.CustomTemplate = "TemporarioCheckBox"
        Me.chkUltimoTempo.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUltimoTempo.ForeColor = System.Drawing.Color.Blue
        Me.chkUltimoTempo.Location = New System.Drawing.Point(24, 73)
        Me.chkUltimoTempo.Name = "chkUltimoTempo"
        Me.chkUltimoTempo.Size = New System.Drawing.Size(111, 17)
        Me.chkUltimoTempo.TabIndex = 3
        Me.chkUltimoTempo.Text = "Ao último tempo"
        '
        'chkAcompanhado
        '
        Me.chkAcompanhado.CustomTemplate = "TemporarioCheckBox"
        Me.chkAcompanhado.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAcompanhado.ForeColor = System.Drawing.Color.Blue
        Me.chkAcompanhado.Location = New System.Drawing.Point(176, 26)
        Me.chkAcompanhado.Name = "chkAcompanhado"
        Me.chkAcompanhado.Size = New System.Drawing.Size(101, 17)
        Me.chkAcompanhado.TabIndex = 1
        Me.chkAcompanhado.Text = "Acompanhado"
        '
        'chkFuros
        '
        Me.chkFuros.CustomTemplate = "TemporarioCheckBox"
        Me.chkFuros.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFuros.ForeColor = System.Drawing.Color.Blue
        Me.chkFuros.Location = New System.Drawing.Point(176, 49)
        Me.chkFuros.Name = "chkFuros"
        Me.chkFuros.Size = New System.Drawing.Size(95, 17)
        Me.chkFuros.TabIndex = 1
        Me.chkFuros.Text = "Furos"
        '
        'chkIntervalos
        '
        Me.chkIntervalos.CustomTemplate = "TemporarioCheckBox"
        Me.chkIntervalos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIntervalos.ForeColor = System.Drawing.Color.Blue
        Me.chkIntervalos.Location = New System.Drawing.Point(176, 73)
        Me.chkIntervalos.Name = "chkIntervalos"
        Me.chkIntervalos.Size = New System.Drawing.Size(95, 17)
        Me.chkIntervalos.TabIndex = 1
        Me.chkIntervalos.Text = "Intervalos"
        '
        'PreImpressao_AutorizacaoSaida
        '
        Me.Controls.Add(Me.gbQuais)
        Me.Controls.Add(GroupBox4)
        Me.Size = New System.Drawing.Size(328, 192)
        GroupBox4.ResumeLayout(False)
        Me.gbQuais.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbQuais As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents chkAlmoco As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkLivre As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkUltimoTempo As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkAcompanhado As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkFuros As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents chkIntervalos As Gizmox.WebGUI.Forms.CheckBox


End Class
