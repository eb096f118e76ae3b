<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QbuilderPerguntaDependente
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btnGravar = New Gizmox.WebGUI.Forms.Button()
        Me.lblTemRespostas = New Gizmox.WebGUI.Forms.Label()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.ckbPerguntaDependente = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.gbOpcoes = New Gizmox.WebGUI.Forms.GroupBox()
        Me.pnlTop = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlBottom = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlContent = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlTop.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGravar
        '
        Me.btnGravar.BackColor = System.Drawing.Color.White
        Me.btnGravar.CustomTemplate = "BtGravar_Style"
        Me.btnGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGravar.ForeColor = System.Drawing.Color.Blue
        Me.btnGravar.Location = New System.Drawing.Point(451, 6)
        Me.btnGravar.Name = "btnGravar"
        Me.btnGravar.Size = New System.Drawing.Size(23, 25)
        Me.btnGravar.TabIndex = 0
        Me.btnGravar.Text = "G"
        Me.ToolTip1.SetToolTip(Me.btnGravar, "Gravar")
        '
        'lblTemRespostas
        '
        Me.lblTemRespostas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTemRespostas.ForeColor = System.Drawing.Color.DarkRed
        Me.lblTemRespostas.Location = New System.Drawing.Point(6, 6)
        Me.lblTemRespostas.Name = "lblTemRespostas"
        Me.lblTemRespostas.Size = New System.Drawing.Size(278, 25)
        Me.lblTemRespostas.TabIndex = 9
        Me.lblTemRespostas.Text = "Esta pergunta já tem respostas associadas." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Editar a " & _
    "mesma pode comprometê-las."
        '
        'Label6
        '
        Me.Label6.CustomTemplate = "TemporarioLegendas"
        Me.Label6.Location = New System.Drawing.Point(24, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 17)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "Pergunta dependente"
        '
        'ckbPerguntaDependente
        '
        Me.ckbPerguntaDependente.CustomTemplate = "TemporarioCheckbox"
        Me.ckbPerguntaDependente.Location = New System.Drawing.Point(9, 9)
        Me.ckbPerguntaDependente.Name = "ckbPerguntaDependente"
        Me.ckbPerguntaDependente.Size = New System.Drawing.Size(15, 15)
        Me.ckbPerguntaDependente.TabIndex = 9
        Me.ckbPerguntaDependente.Text = " "
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Pergunta"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'gbOpcoes
        '
        Me.gbOpcoes.CustomTemplate = "TemporarioTitulo"
        Me.gbOpcoes.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbOpcoes.Location = New System.Drawing.Point(5, 601)
        Me.gbOpcoes.Name = "gbOpcoes"
        Me.gbOpcoes.Size = New System.Drawing.Size(347, 217)
        Me.gbOpcoes.TabIndex = 7
        Me.gbOpcoes.TabStop = False
        Me.gbOpcoes.Text = "Opções de resposta"
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.Label6)
        Me.pnlTop.Controls.Add(Me.ckbPerguntaDependente)
        Me.pnlTop.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(480, 32)
        Me.pnlTop.TabIndex = 10
        '
        'pnlBottom
        '
        Me.pnlBottom.Controls.Add(Me.lblTemRespostas)
        Me.pnlBottom.Controls.Add(Me.btnGravar)
        Me.pnlBottom.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 491)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(480, 37)
        Me.pnlBottom.TabIndex = 11
        '
        'pnlContent
        '
        Me.pnlContent.AutoScroll = True
        Me.pnlContent.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.pnlContent.Location = New System.Drawing.Point(0, 32)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Size = New System.Drawing.Size(480, 459)
        Me.pnlContent.TabIndex = 12
        '
        'QbuilderPerguntaDependente
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlTop)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedToolWindow
        Me.Size = New System.Drawing.Size(480, 528)
        Me.pnlTop.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents btnGravar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lblTemRespostas As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents ckbPerguntaDependente As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents gbOpcoes As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents pnlTop As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlBottom As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlContent As Gizmox.WebGUI.Forms.Panel
End Class
