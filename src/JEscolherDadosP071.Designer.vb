<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP071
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
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Dim Label2 As Gizmox.WebGUI.Forms.Label
        Dim Label3 As Gizmox.WebGUI.Forms.Label
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.cmbPercentagem = New Gizmox.WebGUI.Forms.ComboBox
        Me.chkOrdemNaTurma = New Gizmox.WebGUI.Forms.CheckBox
        Me.CkWord = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo = New Gizmox.WebGUI.Forms.CheckBox
        Label1 = New Gizmox.WebGUI.Forms.Label
        Label2 = New Gizmox.WebGUI.Forms.Label
        Label3 = New Gizmox.WebGUI.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(45, 48)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(54, 15)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(43, 83)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(56, 15)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Label3.CustomTemplate = "TemporarioLegendas"
        Label3.ForeColor = System.Drawing.Color.Blue
        Label3.Location = New System.Drawing.Point(43, 119)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(56, 17)
        Label3.TabIndex = 3
        Label3.Text = "% FI"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(231, 264)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.None
        Me.DTPDataInicio.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Monday
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.Transparent
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(103, 44)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Single
        Me.DTPDataFim.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Monday
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(103, 79)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataFim.TabIndex = 4
        '
        'cmbPercentagem
        '
        Me.cmbPercentagem.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbPercentagem.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbPercentagem.CustomTemplate = "TemporarioComboBox"
        Me.cmbPercentagem.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbPercentagem.ForeColor = System.Drawing.Color.DimGray
        Me.cmbPercentagem.Location = New System.Drawing.Point(103, 116)
        Me.cmbPercentagem.Name = "cmbPercentagem"
        Me.cmbPercentagem.Size = New System.Drawing.Size(128, 21)
        Me.cmbPercentagem.TabIndex = 4
        Me.ToolTip1.SetToolTip(Me.cmbPercentagem, "Percentagem de Faltas Justificadas")
        '
        'chkOrdemNaTurma
        '
        Me.chkOrdemNaTurma.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOrdemNaTurma.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemNaTurma.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemNaTurma.Location = New System.Drawing.Point(9, 189)
        Me.chkOrdemNaTurma.Name = "chkOrdemNaTurma"
        Me.chkOrdemNaTurma.Size = New System.Drawing.Size(222, 24)
        Me.chkOrdemNaTurma.TabIndex = 3
        Me.chkOrdemNaTurma.Text = "Ordenar por número de ordem na turma"
        Me.ToolTip1.SetToolTip(Me.chkOrdemNaTurma, "Ordenar os alunos por número de ordem na turma")
        '
        'CkWord
        '
        Me.CkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkWord.CustomTemplate = "TemporarioCheckBox"
        Me.CkWord.ForeColor = System.Drawing.Color.Blue
        Me.CkWord.Location = New System.Drawing.Point(44, 151)
        Me.CkWord.Name = "CkWord"
        Me.CkWord.Size = New System.Drawing.Size(187, 24)
        Me.CkWord.TabIndex = 3
        Me.CkWord.Text = "Gerar documento Word"
        '
        'chkApenasAlunoTurmaCorrenteAnoLetivo
        '
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.CustomTemplate = "TemporarioCheckBox"
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.ForeColor = System.Drawing.Color.Blue
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.Location = New System.Drawing.Point(9, 223)
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.Name = "chkApenasAlunoTurmaCorrenteAnoLetivo"
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.Size = New System.Drawing.Size(222, 34)
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.TabIndex = 3
        Me.chkApenasAlunoTurmaCorrenteAnoLetivo.Text = "Apenas alunos da turma do corrente ano letivo"
        Me.ToolTip1.SetToolTip(Me.chkApenasAlunoTurmaCorrenteAnoLetivo, "Ordenar os alunos por número de ordem na turma")
        '
        'JEscolherDadosP071
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Single
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkApenasAlunoTurmaCorrenteAnoLetivo)
        Me.Controls.Add(Me.chkOrdemNaTurma)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.cmbPercentagem)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.CkWord)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 298)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cmbPercentagem As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents chkOrdemNaTurma As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkApenasAlunoTurmaCorrenteAnoLetivo As Gizmox.WebGUI.Forms.CheckBox

End Class
