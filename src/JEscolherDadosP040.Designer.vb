Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP040
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkTodasAsDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkDisciplinaSeleccionada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkOrdemNumeroTurma = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(210, 121)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkTodasAsDisciplinas
        '
        Me.CkTodasAsDisciplinas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkTodasAsDisciplinas.CustomTemplate = "TemporarioCheckBox"
        Me.CkTodasAsDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasAsDisciplinas.Location = New System.Drawing.Point(11, 9)
        Me.CkTodasAsDisciplinas.Name = "CkTodasAsDisciplinas"
        Me.CkTodasAsDisciplinas.Size = New System.Drawing.Size(224, 24)
        Me.CkTodasAsDisciplinas.TabIndex = 3
        Me.CkTodasAsDisciplinas.Text = "Todas as disciplinas"
        '
        'CkDisciplinaSeleccionada
        '
        Me.CkDisciplinaSeleccionada.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkDisciplinaSeleccionada.CustomTemplate = "TemporarioCheckBox"
        Me.CkDisciplinaSeleccionada.ForeColor = System.Drawing.Color.Blue
        Me.CkDisciplinaSeleccionada.Location = New System.Drawing.Point(11, 40)
        Me.CkDisciplinaSeleccionada.Name = "CkDisciplinaSeleccionada"
        Me.CkDisciplinaSeleccionada.Size = New System.Drawing.Size(224, 24)
        Me.CkDisciplinaSeleccionada.TabIndex = 4
        Me.CkDisciplinaSeleccionada.Text = "Disciplinas selecionadas"
        '
        'chkOrdemNumeroTurma
        '
        Me.chkOrdemNumeroTurma.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOrdemNumeroTurma.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemNumeroTurma.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemNumeroTurma.Location = New System.Drawing.Point(9, 73)
        Me.chkOrdemNumeroTurma.Name = "chkOrdemNumeroTurma"
        Me.chkOrdemNumeroTurma.Size = New System.Drawing.Size(226, 24)
        Me.chkOrdemNumeroTurma.TabIndex = 3
        Me.chkOrdemNumeroTurma.Text = "Ordenar por número de ordem na turma"
        Me.ToolTip1.SetToolTip(Me.chkOrdemNumeroTurma, "Ordenar os alunos por número de ordem na turma")
        '
        'JEscolherDadosP040
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkOrdemNumeroTurma)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.CkDisciplinaSeleccionada)
        Me.Controls.Add(Me.CkTodasAsDisciplinas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(247, 155)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Button
    Friend WithEvents CkTodasAsDisciplinas As CheckBox
    Friend WithEvents CkDisciplinaSeleccionada As CheckBox
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents chkOrdemNumeroTurma As CheckBox
End Class
