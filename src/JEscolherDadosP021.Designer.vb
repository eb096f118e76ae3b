<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP021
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
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkFaltasJustificadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasRecup = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDisciplinasApoio = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSeparaModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkActividades = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(45, 50)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 23)
        Label1.TabIndex = 5
        Label1.Text = "De"
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(45, 85)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(34, 23)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(217, 294)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.White, System.Drawing.Color))
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(94, 46)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.White, System.Drawing.Color))
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(94, 81)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkFaltasJustificadas
        '
        Me.chkFaltasJustificadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasJustificadas.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasJustificadas.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasJustificadas.Location = New System.Drawing.Point(44, 240)
        Me.chkFaltasJustificadas.Name = "chkFaltasJustificadas"
        Me.chkFaltasJustificadas.Size = New System.Drawing.Size(178, 24)
        Me.chkFaltasJustificadas.TabIndex = 3
        Me.chkFaltasJustificadas.Text = "Coluna para faltas justificadas"
        Me.ToolTip1.SetToolTip(Me.chkFaltasJustificadas, "Mostrar uma coluna própria para as faltas justificadas")
        '
        'CkWord
        '
        Me.CkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkWord.CustomTemplate = "TemporarioCheckBox"
        Me.CkWord.ForeColor = System.Drawing.Color.Blue
        Me.CkWord.Location = New System.Drawing.Point(44, 264)
        Me.CkWord.Name = "CkWord"
        Me.CkWord.Size = New System.Drawing.Size(178, 24)
        Me.CkWord.TabIndex = 3
        Me.CkWord.Text = "Gerar documento Word"
        '
        'chkTodos
        '
        Me.chkTodos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodos.Location = New System.Drawing.Point(44, 108)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Size = New System.Drawing.Size(178, 24)
        Me.chkTodos.TabIndex = 3
        Me.chkTodos.Text = "Imprimir todos os alunos"
        '
        'chkFaltasRecup
        '
        Me.chkFaltasRecup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasRecup.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasRecup.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasRecup.Location = New System.Drawing.Point(44, 158)
        Me.chkFaltasRecup.Name = "chkFaltasRecup"
        Me.chkFaltasRecup.Size = New System.Drawing.Size(178, 24)
        Me.chkFaltasRecup.TabIndex = 3
        Me.chkFaltasRecup.Text = "Incluir faltas recuperadas"
        '
        'chkDisciplinasApoio
        '
        Me.chkDisciplinasApoio.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDisciplinasApoio.CustomTemplate = "TemporarioCheckBox"
        Me.chkDisciplinasApoio.ForeColor = System.Drawing.Color.Blue
        Me.chkDisciplinasApoio.Location = New System.Drawing.Point(44, 185)
        Me.chkDisciplinasApoio.Name = "chkDisciplinasApoio"
        Me.chkDisciplinasApoio.Size = New System.Drawing.Size(178, 24)
        Me.chkDisciplinasApoio.TabIndex = 3
        Me.chkDisciplinasApoio.Text = "Incluir disciplinas de apoio"
        '
        'chkSeparaModulos
        '
        Me.chkSeparaModulos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSeparaModulos.CustomTemplate = "TemporarioCheckBox"
        Me.chkSeparaModulos.ForeColor = System.Drawing.Color.Blue
        Me.chkSeparaModulos.Location = New System.Drawing.Point(44, 133)
        Me.chkSeparaModulos.Name = "chkSeparaModulos"
        Me.chkSeparaModulos.Size = New System.Drawing.Size(178, 24)
        Me.chkSeparaModulos.TabIndex = 3
        Me.chkSeparaModulos.Text = "Imprimir com módulos"
        '
        'chkActividades
        '
        Me.chkActividades.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkActividades.CustomTemplate = "TemporarioCheckBox"
        Me.chkActividades.ForeColor = System.Drawing.Color.Blue
        Me.chkActividades.Location = New System.Drawing.Point(44, 213)
        Me.chkActividades.Name = "chkActividades"
        Me.chkActividades.Size = New System.Drawing.Size(178, 24)
        Me.chkActividades.TabIndex = 3
        Me.chkActividades.Text = "Incluir atividades não letivas"
        '
        'JEscolherDadosP021
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.Blue, System.Drawing.Color))
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkFaltasJustificadas)
        Me.Controls.Add(Me.chkActividades)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkSeparaModulos)
        Me.Controls.Add(Me.chkDisciplinasApoio)
        Me.Controls.Add(Me.chkFaltasRecup)
        Me.Controls.Add(Me.chkTodos)
        Me.Controls.Add(Me.CkWord)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(253, 332)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasRecup As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDisciplinasApoio As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSeparaModulos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkActividades As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasJustificadas As Gizmox.WebGUI.Forms.CheckBox

End Class
