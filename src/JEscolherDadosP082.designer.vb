Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP082
    Inherits InovarMais.Core.Web.FormBase

    'Form de overrides dispose para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbAlunoSeleccionado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkDataHora = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(240, 124)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbAlunoSeleccionado
        '
        Me.CkbAlunoSeleccionado.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbAlunoSeleccionado.Checked = True
        Me.CkbAlunoSeleccionado.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbAlunoSeleccionado.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkbAlunoSeleccionado.ForeColor = System.Drawing.Color.Blue
        Me.CkbAlunoSeleccionado.Location = New System.Drawing.Point(25, 13)
        Me.CkbAlunoSeleccionado.Name = "CkbAlunoSeleccionado"
        Me.CkbAlunoSeleccionado.Size = New System.Drawing.Size(198, 24)
        Me.CkbAlunoSeleccionado.TabIndex = 3
        Me.CkbAlunoSeleccionado.Text = "Aluno selecionado"
        '
        'CkbTodosAlunos
        '
        Me.CkbTodosAlunos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbTodosAlunos.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkbTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodosAlunos.Location = New System.Drawing.Point(25, 48)
        Me.CkbTodosAlunos.Name = "CkbTodosAlunos"
        Me.CkbTodosAlunos.Size = New System.Drawing.Size(198, 24)
        Me.CkbTodosAlunos.TabIndex = 4
        Me.CkbTodosAlunos.Text = "Todos os alunos"
        '
        'chkDataHora
        '
        Me.chkDataHora.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDataHora.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkDataHora.ForeColor = System.Drawing.Color.Blue
        Me.chkDataHora.Location = New System.Drawing.Point(25, 84)
        Me.chkDataHora.Name = "chkDataHora"
        Me.chkDataHora.Size = New System.Drawing.Size(198, 24)
        Me.chkDataHora.TabIndex = 4
        Me.chkDataHora.Text = "Imprimir com Data/Hora da Prova"
        '
        'JEscolherDadosP082
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkDataHora)
        Me.Controls.Add(Me.CkbTodosAlunos)
        Me.Controls.Add(Me.CkbAlunoSeleccionado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 150)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbAlunoSeleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkDataHora As Gizmox.WebGUI.Forms.CheckBox
End Class
