Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP081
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
        Me.CkTodasAsDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkDisciplinaSeleccionada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkAlunosInscritos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(240, 115)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkTodasAsDisciplinas
        '
        Me.CkTodasAsDisciplinas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkTodasAsDisciplinas.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkTodasAsDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasAsDisciplinas.Location = New System.Drawing.Point(38, 13)
        Me.CkTodasAsDisciplinas.Name = "CkTodasAsDisciplinas"
        Me.CkTodasAsDisciplinas.Size = New System.Drawing.Size(178, 24)
        Me.CkTodasAsDisciplinas.TabIndex = 3
        Me.CkTodasAsDisciplinas.Text = "Todas as disciplinas"
        '
        'CkDisciplinaSeleccionada
        '
        Me.CkDisciplinaSeleccionada.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkDisciplinaSeleccionada.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkDisciplinaSeleccionada.ForeColor = System.Drawing.Color.Blue
        Me.CkDisciplinaSeleccionada.Location = New System.Drawing.Point(38, 44)
        Me.CkDisciplinaSeleccionada.Name = "CkDisciplinaSeleccionada"
        Me.CkDisciplinaSeleccionada.Size = New System.Drawing.Size(178, 24)
        Me.CkDisciplinaSeleccionada.TabIndex = 4
        Me.CkDisciplinaSeleccionada.Text = "Disciplinas selecionadas"
        '
        'chkAlunosInscritos
        '
        Me.chkAlunosInscritos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAlunosInscritos.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkAlunosInscritos.ForeColor = System.Drawing.Color.Blue
        Me.chkAlunosInscritos.Location = New System.Drawing.Point(38, 73)
        Me.chkAlunosInscritos.Name = "chkAlunosInscritos"
        Me.chkAlunosInscritos.Size = New System.Drawing.Size(178, 24)
        Me.chkAlunosInscritos.TabIndex = 4
        Me.chkAlunosInscritos.Text = "Apenas com alunos inscritos"
        '
        'JEscolherDadosP081
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkAlunosInscritos)
        Me.Controls.Add(Me.CkDisciplinaSeleccionada)
        Me.Controls.Add(Me.CkTodasAsDisciplinas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 140)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkTodasAsDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkDisciplinaSeleccionada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkAlunosInscritos As Gizmox.WebGUI.Forms.CheckBox
End Class
