<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP023
    Inherits InovarMais.Core.Web.FormBase

    'Windows Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'Windows Form Designer generated code
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.CkbAlunoSeleccionado = New Gizmox.WebGUI.Forms.CheckBox
        Me.CkbTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.chkMostraDadosEE = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkPrimOutorgEscola = New Gizmox.WebGUI.Forms.CheckBox
        Me.lblPortaria = New Gizmox.WebGUI.Forms.Label
        Me.txtPortaria = New Gizmox.WebGUI.Forms.TextBox
        Me.chkSemEmpresa = New Gizmox.WebGUI.Forms.CheckBox
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(283, 283)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 27)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbAlunoSeleccionado
        '
        Me.CkbAlunoSeleccionado.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbAlunoSeleccionado.CustomTemplate = "TemporarioCheckBox"
        Me.CkbAlunoSeleccionado.ForeColor = System.Drawing.Color.Blue
        Me.CkbAlunoSeleccionado.Location = New System.Drawing.Point(14, 24)
        Me.CkbAlunoSeleccionado.Name = "CkbAlunoSeleccionado"
        Me.CkbAlunoSeleccionado.Size = New System.Drawing.Size(247, 24)
        Me.CkbAlunoSeleccionado.TabIndex = 3
        Me.CkbAlunoSeleccionado.Text = "Aluno selecionado"
        '
        'CkbTodosAlunos
        '
        Me.CkbTodosAlunos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbTodosAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodosAlunos.Location = New System.Drawing.Point(14, 59)
        Me.CkbTodosAlunos.Name = "CkbTodosAlunos"
        Me.CkbTodosAlunos.Size = New System.Drawing.Size(247, 24)
        Me.CkbTodosAlunos.TabIndex = 4
        Me.CkbTodosAlunos.Text = "Todos os alunos"
        '
        'chkMostraDadosEE
        '
        Me.chkMostraDadosEE.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraDadosEE.CustomTemplate = "TemporarioCheckBox"
        Me.chkMostraDadosEE.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraDadosEE.Location = New System.Drawing.Point(14, 191)
        Me.chkMostraDadosEE.Name = "chkMostraDadosEE"
        Me.chkMostraDadosEE.Size = New System.Drawing.Size(247, 24)
        Me.chkMostraDadosEE.TabIndex = 3
        Me.chkMostraDadosEE.Text = "Permitir documento identificação do EE"
        Me.ToolTip1.SetToolTip(Me.chkMostraDadosEE, "Imprimir com campo que possibilita a introdução dos dados do documento de identifi" & _
                "cação do Encarregado de Educação")
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(14, 93)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(247, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkPrimOutorgEscola
        '
        Me.chkPrimOutorgEscola.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPrimOutorgEscola.Checked = True
        Me.chkPrimOutorgEscola.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkPrimOutorgEscola.CustomTemplate = "TemporarioCheckBox"
        Me.chkPrimOutorgEscola.ForeColor = System.Drawing.Color.Blue
        Me.chkPrimOutorgEscola.Location = New System.Drawing.Point(14, 126)
        Me.chkPrimOutorgEscola.Name = "chkPrimOutorgEscola"
        Me.chkPrimOutorgEscola.Size = New System.Drawing.Size(247, 24)
        Me.chkPrimOutorgEscola.TabIndex = 4
        Me.chkPrimOutorgEscola.Text = "Primeiro outorgante (Empresa)"
        '
        'lblPortaria
        '
        Me.lblPortaria.CustomTemplate = "TemporarioLegendas"
        Me.lblPortaria.ForeColor = System.Drawing.Color.Blue
        Me.lblPortaria.Location = New System.Drawing.Point(16, 223)
        Me.lblPortaria.Name = "lblPortaria"
        Me.lblPortaria.Size = New System.Drawing.Size(73, 18)
        Me.lblPortaria.TabIndex = 3
        Me.lblPortaria.Text = "Ao abrigo de:"
        '
        'txtPortaria
        '
        Me.txtPortaria.AllowDrag = False
        Me.txtPortaria.Location = New System.Drawing.Point(19, 249)
        Me.txtPortaria.MaxLength = 100
        Me.txtPortaria.Name = "txtPortaria"
        Me.txtPortaria.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtPortaria.Size = New System.Drawing.Size(289, 21)
        Me.txtPortaria.TabIndex = 0
        '
        'chkSemEmpresa
        '
        Me.chkSemEmpresa.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSemEmpresa.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemEmpresa.ForeColor = System.Drawing.Color.Blue
        Me.chkSemEmpresa.Location = New System.Drawing.Point(14, 159)
        Me.chkSemEmpresa.Name = "chkSemEmpresa"
        Me.chkSemEmpresa.Size = New System.Drawing.Size(247, 24)
        Me.chkSemEmpresa.TabIndex = 4
        Me.chkSemEmpresa.Text = "Não incluir a empresa como outorgante"
        '
        'JEscolherDadosP023
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkSemEmpresa)
        Me.Controls.Add(Me.txtPortaria)
        Me.Controls.Add(Me.lblPortaria)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkMostraDadosEE)
        Me.Controls.Add(Me.chkPrimOutorgEscola)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbTodosAlunos)
        Me.Controls.Add(Me.CkbAlunoSeleccionado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(321, 323)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbAlunoSeleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkPrimOutorgEscola As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraDadosEE As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents lblPortaria As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtPortaria As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents chkSemEmpresa As Gizmox.WebGUI.Forms.CheckBox
End Class
