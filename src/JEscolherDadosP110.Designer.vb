<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP110
    Inherits InovarMais.Core.Web.FormBase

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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbTurmaSelecionada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkMediaCursoDecLei139 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAverbamento = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(281, 193)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbTurmaSelecionada
        '
        Me.CkbTurmaSelecionada.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTurmaSelecionada.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbTurmaSelecionada.ForeColor = System.Drawing.Color.Blue
        Me.CkbTurmaSelecionada.Location = New System.Drawing.Point(29, 14)
        Me.CkbTurmaSelecionada.Name = "CkbTurmaSelecionada"
        Me.CkbTurmaSelecionada.Size = New System.Drawing.Size(168, 24)
        Me.CkbTurmaSelecionada.TabIndex = 3
        Me.CkbTurmaSelecionada.Text = "Turma selecionada"
        '
        'CkbTodasTurmas
        '
        Me.CkbTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodasTurmas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodasTurmas.Location = New System.Drawing.Point(29, 42)
        Me.CkbTodasTurmas.Name = "CkbTodasTurmas"
        Me.CkbTodasTurmas.Size = New System.Drawing.Size(168, 24)
        Me.CkbTodasTurmas.TabIndex = 4
        Me.CkbTodasTurmas.Text = "Todas as turmas"
        '
        'chkMediaCursoDecLei139
        '
        Me.chkMediaCursoDecLei139.CustomTemplate = "TemporarioCheckBox"
        Me.chkMediaCursoDecLei139.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkMediaCursoDecLei139.ForeColor = System.Drawing.Color.Blue
        Me.chkMediaCursoDecLei139.Location = New System.Drawing.Point(265, 68)
        Me.chkMediaCursoDecLei139.Name = "chkMediaCursoDecLei139"
        Me.chkMediaCursoDecLei139.Size = New System.Drawing.Size(168, 23)
        Me.chkMediaCursoDecLei139.TabIndex = 4
        Me.chkMediaCursoDecLei139.Text = "Média do curso (DL 139)"
        Me.ToolTip1.SetToolTip(Me.chkMediaCursoDecLei139, "Média do  Curso sem a disciplina de Educação Física")
        Me.chkMediaCursoDecLei139.Visible = False
        '
        'chkWord
        '
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(29, 68)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(168, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkAverbamento
        '
        Me.chkAverbamento.CustomTemplate = "TemporarioCheckBox"
        Me.chkAverbamento.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.chkAverbamento.Location = New System.Drawing.Point(29, 120)
        Me.chkAverbamento.Name = "chkAverbamento"
        Me.chkAverbamento.Size = New System.Drawing.Size(267, 32)
        Me.chkAverbamento.TabIndex = 4
        Me.chkAverbamento.Text = "Verificar Averbamento (Anos não terminais)"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(29, 96)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(168, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkSemFaltas
        '
        Me.chkSemFaltas.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemFaltas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.chkSemFaltas.ForeColor = System.Drawing.Color.Blue
        Me.chkSemFaltas.Location = New System.Drawing.Point(29, 188)
        Me.chkSemFaltas.Name = "chkSemFaltas"
        Me.chkSemFaltas.Size = New System.Drawing.Size(156, 24)
        Me.chkSemFaltas.TabIndex = 3
        Me.chkSemFaltas.Text = "Sem registo de faltas"
        '
        'chkModulos
        '
        Me.chkModulos.CustomTemplate = "TemporarioCheckBox"
        Me.chkModulos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkModulos.ForeColor = System.Drawing.Color.Blue
        Me.chkModulos.Location = New System.Drawing.Point(29, 155)
        Me.chkModulos.Name = "chkModulos"
        Me.chkModulos.Size = New System.Drawing.Size(277, 25)
        Me.chkModulos.TabIndex = 4
        Me.chkModulos.Text = "Incluir UFCD/módulos da componente tecnológica"
        '
        'JEscolherDadosP110
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = CType(Gizmox.WebGUI.Forms.BorderStyle.Solid, Gizmox.WebGUI.Forms.BorderStyle)
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkModulos)
        Me.Controls.Add(Me.chkSemFaltas)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkAverbamento)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkMediaCursoDecLei139)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbTodasTurmas)
        Me.Controls.Add(Me.CkbTurmaSelecionada)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(315, 238)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbTurmaSelecionada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMediaCursoDecLei139 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAverbamento As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemFaltas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkModulos As Gizmox.WebGUI.Forms.CheckBox
End Class
