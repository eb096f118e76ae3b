<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP117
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
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkOrdenarDisciplina = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkOrdenarPorDataMedida = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasFJPorRecuperar = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodosAlunos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodosAnos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaturaAlunoEEDC = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDescricaoMedida = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaturaOrgaoGest = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEntreDatas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.pnlDatas = New Gizmox.WebGUI.Forms.Panel()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.chkAssinaturaAlunoDocente = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDisciplinaSel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasFIPorRecuperar = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.pnlDatas.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(120, 11)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(26, 17)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(6, 12)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(23, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(288, 436)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'chkOrdenarDisciplina
        '
        Me.chkOrdenarDisciplina.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdenarDisciplina.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdenarDisciplina.Location = New System.Drawing.Point(27, 18)
        Me.chkOrdenarDisciplina.Name = "chkOrdenarDisciplina"
        Me.chkOrdenarDisciplina.Size = New System.Drawing.Size(209, 24)
        Me.chkOrdenarDisciplina.TabIndex = 3
        Me.chkOrdenarDisciplina.Text = "Ordenar por disciplina"
        '
        'chkOrdenarPorDataMedida
        '
        Me.chkOrdenarPorDataMedida.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdenarPorDataMedida.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdenarPorDataMedida.Location = New System.Drawing.Point(27, 48)
        Me.chkOrdenarPorDataMedida.Name = "chkOrdenarPorDataMedida"
        Me.chkOrdenarPorDataMedida.Size = New System.Drawing.Size(238, 24)
        Me.chkOrdenarPorDataMedida.TabIndex = 3
        Me.chkOrdenarPorDataMedida.Text = "Ordenar por data da medida"
        '
        'chkFaltasFJPorRecuperar
        '
        Me.chkFaltasFJPorRecuperar.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasFJPorRecuperar.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasFJPorRecuperar.Location = New System.Drawing.Point(27, 79)
        Me.chkFaltasFJPorRecuperar.Name = "chkFaltasFJPorRecuperar"
        Me.chkFaltasFJPorRecuperar.Size = New System.Drawing.Size(238, 24)
        Me.chkFaltasFJPorRecuperar.TabIndex = 3
        Me.chkFaltasFJPorRecuperar.Text = "Incluir faltas justificadas por recuperar"
        '
        'chkTodosAlunos
        '
        Me.chkTodosAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodosAlunos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodosAlunos.Location = New System.Drawing.Point(27, 165)
        Me.chkTodosAlunos.Name = "chkTodosAlunos"
        Me.chkTodosAlunos.Size = New System.Drawing.Size(178, 24)
        Me.chkTodosAlunos.TabIndex = 3
        Me.chkTodosAlunos.Text = "Todos os alunos da turma"
        '
        'chkTodosAnos
        '
        Me.chkTodosAnos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodosAnos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodosAnos.Location = New System.Drawing.Point(27, 136)
        Me.chkTodosAnos.Name = "chkTodosAnos"
        Me.chkTodosAnos.Size = New System.Drawing.Size(178, 24)
        Me.chkTodosAnos.TabIndex = 3
        Me.chkTodosAnos.Text = "Todos os anos do curso"
        '
        'chkAssinaturaAlunoEEDC
        '
        Me.chkAssinaturaAlunoEEDC.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaAlunoEEDC.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaAlunoEEDC.Location = New System.Drawing.Point(27, 226)
        Me.chkAssinaturaAlunoEEDC.Name = "chkAssinaturaAlunoEEDC"
        Me.chkAssinaturaAlunoEEDC.Size = New System.Drawing.Size(279, 24)
        Me.chkAssinaturaAlunoEEDC.TabIndex = 3
        Me.chkAssinaturaAlunoEEDC.Text = "Com assinaturas do aluno / EE / dir. curso"
        '
        'chkDescricaoMedida
        '
        Me.chkDescricaoMedida.CustomTemplate = "TemporarioCheckBox"
        Me.chkDescricaoMedida.ForeColor = System.Drawing.Color.Blue
        Me.chkDescricaoMedida.Location = New System.Drawing.Point(27, 315)
        Me.chkDescricaoMedida.Name = "chkDescricaoMedida"
        Me.chkDescricaoMedida.Size = New System.Drawing.Size(279, 24)
        Me.chkDescricaoMedida.TabIndex = 3
        Me.chkDescricaoMedida.Text = "Incluir descrição da medida"
        '
        'chkAssinaturaOrgaoGest
        '
        Me.chkAssinaturaOrgaoGest.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaOrgaoGest.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaOrgaoGest.Location = New System.Drawing.Point(27, 286)
        Me.chkAssinaturaOrgaoGest.Name = "chkAssinaturaOrgaoGest"
        Me.chkAssinaturaOrgaoGest.Size = New System.Drawing.Size(279, 24)
        Me.chkAssinaturaOrgaoGest.TabIndex = 3
        Me.chkAssinaturaOrgaoGest.Text = "Com assinatura do órgão de gestão"
        '
        'chkEntreDatas
        '
        Me.chkEntreDatas.CustomTemplate = "TemporarioCheckBox"
        Me.chkEntreDatas.ForeColor = System.Drawing.Color.Blue
        Me.chkEntreDatas.Location = New System.Drawing.Point(27, 344)
        Me.chkEntreDatas.Name = "chkEntreDatas"
        Me.chkEntreDatas.Size = New System.Drawing.Size(279, 24)
        Me.chkEntreDatas.TabIndex = 3
        Me.chkEntreDatas.Text = "Entre datas"
        '
        'pnlDatas
        '
        Me.pnlDatas.Controls.Add(Me.DTPDataInicio)
        Me.pnlDatas.Controls.Add(Me.DTPDataFim)
        Me.pnlDatas.Controls.Add(Label1)
        Me.pnlDatas.Controls.Add(Label2)
        Me.pnlDatas.Location = New System.Drawing.Point(45, 373)
        Me.pnlDatas.Name = "pnlDatas"
        Me.pnlDatas.Size = New System.Drawing.Size(252, 39)
        Me.pnlDatas.TabIndex = 4
        Me.pnlDatas.Visible = False
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(31, 9)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(148, 10)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkAssinaturaAlunoDocente
        '
        Me.chkAssinaturaAlunoDocente.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaAlunoDocente.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaAlunoDocente.Location = New System.Drawing.Point(27, 257)
        Me.chkAssinaturaAlunoDocente.Name = "chkAssinaturaAlunoDocente"
        Me.chkAssinaturaAlunoDocente.Size = New System.Drawing.Size(279, 24)
        Me.chkAssinaturaAlunoDocente.TabIndex = 3
        Me.chkAssinaturaAlunoDocente.Text = "Com assinaturas do aluno e docente"
        '
        'chkDisciplinaSel
        '
        Me.chkDisciplinaSel.CustomTemplate = "TemporarioCheckBox"
        Me.chkDisciplinaSel.ForeColor = System.Drawing.Color.Blue
        Me.chkDisciplinaSel.Location = New System.Drawing.Point(27, 196)
        Me.chkDisciplinaSel.Name = "chkDisciplinaSel"
        Me.chkDisciplinaSel.Size = New System.Drawing.Size(178, 24)
        Me.chkDisciplinaSel.TabIndex = 3
        Me.chkDisciplinaSel.Text = "Apenas disciplina selecionada"
        '
        'chkFaltasFIPorRecuperar
        '
        Me.chkFaltasFIPorRecuperar.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasFIPorRecuperar.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasFIPorRecuperar.Location = New System.Drawing.Point(27, 109)
        Me.chkFaltasFIPorRecuperar.Name = "chkFaltasFIPorRecuperar"
        Me.chkFaltasFIPorRecuperar.Size = New System.Drawing.Size(255, 24)
        Me.chkFaltasFIPorRecuperar.TabIndex = 3
        Me.chkFaltasFIPorRecuperar.Text = "Incluir faltas injustificadas por recuperar"
        '
        'JEscolherDadosP117
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkFaltasFIPorRecuperar)
        Me.Controls.Add(Me.chkDisciplinaSel)
        Me.Controls.Add(Me.chkAssinaturaAlunoDocente)
        Me.Controls.Add(Me.pnlDatas)
        Me.Controls.Add(Me.chkEntreDatas)
        Me.Controls.Add(Me.chkAssinaturaOrgaoGest)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkDescricaoMedida)
        Me.Controls.Add(Me.chkAssinaturaAlunoEEDC)
        Me.Controls.Add(Me.chkTodosAnos)
        Me.Controls.Add(Me.chkTodosAlunos)
        Me.Controls.Add(Me.chkFaltasFJPorRecuperar)
        Me.Controls.Add(Me.chkOrdenarPorDataMedida)
        Me.Controls.Add(Me.chkOrdenarDisciplina)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(315, 465)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlDatas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkOrdenarDisciplina As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkOrdenarPorDataMedida As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasFJPorRecuperar As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodosAlunos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodosAnos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaturaAlunoEEDC As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDescricaoMedida As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaturaOrgaoGest As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEntreDatas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents pnlDatas As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents chkAssinaturaAlunoDocente As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDisciplinaSel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasFIPorRecuperar As Gizmox.WebGUI.Forms.CheckBox
End Class
