<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP056
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.CkbAlunoSeleccionado = New Gizmox.WebGUI.Forms.CheckBox
        Me.CkbTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox
        Me.txtObservacoes = New Gizmox.WebGUI.Forms.TextBox
        Me.chkHoraSaida = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkIncluirConsentimentosEE = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkIncluirEnquadramentosEE = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkLegendaFolhaSeparada = New Gizmox.WebGUI.Forms.CheckBox
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(473, 223)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbAlunoSeleccionado
        '
        Me.CkbAlunoSeleccionado.Checked = True
        Me.CkbAlunoSeleccionado.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbAlunoSeleccionado.CustomTemplate = "TemporarioCheckBox"
        Me.CkbAlunoSeleccionado.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbAlunoSeleccionado.ForeColor = System.Drawing.Color.Blue
        Me.CkbAlunoSeleccionado.Location = New System.Drawing.Point(17, 9)
        Me.CkbAlunoSeleccionado.Name = "CkbAlunoSeleccionado"
        Me.CkbAlunoSeleccionado.Size = New System.Drawing.Size(126, 24)
        Me.CkbAlunoSeleccionado.TabIndex = 3
        Me.CkbAlunoSeleccionado.Text = "Aluno selecionado"
        '
        'CkbTodosAlunos
        '
        Me.CkbTodosAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodosAlunos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodosAlunos.Location = New System.Drawing.Point(156, 9)
        Me.CkbTodosAlunos.Name = "CkbTodosAlunos"
        Me.CkbTodosAlunos.Size = New System.Drawing.Size(120, 24)
        Me.CkbTodosAlunos.TabIndex = 4
        Me.CkbTodosAlunos.Text = "Todos os alunos"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtObservacoes)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Location = New System.Drawing.Point(13, 99)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(485, 115)
        Me.GroupBox1.TabIndex = 5
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = " Notas "
        '
        'txtObservacoes
        '
        Me.txtObservacoes.AllowDrag = False
        Me.txtObservacoes.Location = New System.Drawing.Point(4, 20)
        Me.txtObservacoes.MaxLength = 500
        Me.txtObservacoes.Multiline = True
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtObservacoes.Size = New System.Drawing.Size(475, 83)
        Me.txtObservacoes.TabIndex = 0
        '
        'chkHoraSaida
        '
        Me.chkHoraSaida.Checked = True
        Me.chkHoraSaida.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkHoraSaida.CustomTemplate = "TemporarioCheckBox"
        Me.chkHoraSaida.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHoraSaida.ForeColor = System.Drawing.Color.Blue
        Me.chkHoraSaida.Location = New System.Drawing.Point(290, 9)
        Me.chkHoraSaida.Name = "chkHoraSaida"
        Me.chkHoraSaida.Size = New System.Drawing.Size(211, 24)
        Me.chkHoraSaida.TabIndex = 4
        Me.chkHoraSaida.Text = "Incluir opção autorização de saída"
        '
        'chkIncluirConsentimentosEE
        '
        Me.chkIncluirConsentimentosEE.CustomTemplate = "TemporarioCheckBox"
        Me.chkIncluirConsentimentosEE.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncluirConsentimentosEE.ForeColor = System.Drawing.Color.Blue
        Me.chkIncluirConsentimentosEE.Location = New System.Drawing.Point(17, 38)
        Me.chkIncluirConsentimentosEE.Name = "chkIncluirConsentimentosEE"
        Me.chkIncluirConsentimentosEE.Size = New System.Drawing.Size(185, 24)
        Me.chkIncluirConsentimentosEE.TabIndex = 4
        Me.chkIncluirConsentimentosEE.Text = "Incluir consentimentos do EE"
        '
        'chkIncluirEnquadramentosEE
        '
        Me.chkIncluirEnquadramentosEE.CustomTemplate = "TemporarioCheckBox"
        Me.chkIncluirEnquadramentosEE.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncluirEnquadramentosEE.ForeColor = System.Drawing.Color.Blue
        Me.chkIncluirEnquadramentosEE.Location = New System.Drawing.Point(204, 38)
        Me.chkIncluirEnquadramentosEE.Name = "chkIncluirEnquadramentosEE"
        Me.chkIncluirEnquadramentosEE.Size = New System.Drawing.Size(294, 24)
        Me.chkIncluirEnquadramentosEE.TabIndex = 4
        Me.chkIncluirEnquadramentosEE.Text = "Incluir enquadramento da relação do EE com o aluno"
        '
        'chkLegendaFolhaSeparada
        '
        Me.chkLegendaFolhaSeparada.Checked = True
        Me.chkLegendaFolhaSeparada.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkLegendaFolhaSeparada.CustomTemplate = "TemporarioCheckBox"
        Me.chkLegendaFolhaSeparada.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkLegendaFolhaSeparada.ForeColor = System.Drawing.Color.Blue
        Me.chkLegendaFolhaSeparada.Location = New System.Drawing.Point(17, 67)
        Me.chkLegendaFolhaSeparada.Name = "chkLegendaFolhaSeparada"
        Me.chkLegendaFolhaSeparada.Size = New System.Drawing.Size(185, 24)
        Me.chkLegendaFolhaSeparada.TabIndex = 4
        Me.chkLegendaFolhaSeparada.Text = "Legenda em folha separada"
        '
        'JEscolherDadosP056
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkLegendaFolhaSeparada)
        Me.Controls.Add(Me.chkIncluirEnquadramentosEE)
        Me.Controls.Add(Me.chkIncluirConsentimentosEE)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkHoraSaida)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.CkbTodosAlunos)
        Me.Controls.Add(Me.CkbAlunoSeleccionado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(511, 259)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbAlunoSeleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents txtObservacoes As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents chkHoraSaida As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkIncluirConsentimentosEE As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkIncluirEnquadramentosEE As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkLegendaFolhaSeparada As Gizmox.WebGUI.Forms.CheckBox
End Class
