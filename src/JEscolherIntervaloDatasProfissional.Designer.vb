<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherIntervaloDatasProfissional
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
        Me.chkOrdemProcesso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasDisciplinasCurso = New Gizmox.WebGUI.Forms.CheckBox()
        Dim LblDe As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim LblAte As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'LblDe
        '
        LblDe.CustomTemplate = "TemporarioLegendas"
        LblDe.ForeColor = System.Drawing.Color.Blue
        LblDe.Location = New System.Drawing.Point(44, 15)
        LblDe.Name = "Label1"
        LblDe.Size = New System.Drawing.Size(34, 17)
        LblDe.TabIndex = 5
        LblDe.Text = "De"
        LblDe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblAte
        '
        LblAte.CustomTemplate = "TemporarioLegendas"
        LblAte.ForeColor = System.Drawing.Color.Blue
        LblAte.Location = New System.Drawing.Point(44, 50)
        LblAte.Name = "Label2"
        LblAte.Size = New System.Drawing.Size(34, 17)
        LblAte.TabIndex = 6
        LblAte.Text = "Até"
        LblAte.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(214, 197)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(82, 12)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(82, 47)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkOrdemProcesso
        '
        Me.chkOrdemProcesso.Checked = True
        Me.chkOrdemProcesso.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkOrdemProcesso.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemProcesso.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemProcesso.Location = New System.Drawing.Point(54, 133)
        Me.chkOrdemProcesso.Name = "chkOrdemProcesso"
        Me.chkOrdemProcesso.Size = New System.Drawing.Size(189, 24)
        Me.chkOrdemProcesso.TabIndex = 3
        Me.chkOrdemProcesso.Text = "Alunos por número de processo"
        Me.ToolTip1.SetToolTip(Me.chkOrdemProcesso, "Mostra os alunos com faltas pelo número de processo (sem esta opção os alunos ser" &
        "ão apresentados por número de ordem)")
        Me.chkOrdemProcesso.Visible = False
        '
        'CkWord
        '
        Me.CkWord.CustomTemplate = "TemporarioCheckBox"
        Me.CkWord.ForeColor = System.Drawing.Color.Blue
        Me.CkWord.Location = New System.Drawing.Point(54, 74)
        Me.CkWord.Name = "CkWord"
        Me.CkWord.Size = New System.Drawing.Size(170, 24)
        Me.CkWord.TabIndex = 3
        Me.CkWord.Text = "Gerar documento Word"
        '
        'chkDataImpressao
        '
        Me.chkDataImpressao.Checked = True
        Me.chkDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDataImpressao.CustomTemplate = "TemporarioCheckBox"
        Me.chkDataImpressao.ForeColor = System.Drawing.Color.Blue
        Me.chkDataImpressao.Location = New System.Drawing.Point(54, 101)
        Me.chkDataImpressao.Name = "chkDataImpressao"
        Me.chkDataImpressao.Size = New System.Drawing.Size(170, 24)
        Me.chkDataImpressao.TabIndex = 3
        Me.chkDataImpressao.Text = "Mostrar data de impressão"
        Me.chkDataImpressao.Visible = False
        '
        'chkTodasDisciplinasCurso
        '
        Me.chkTodasDisciplinasCurso.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasDisciplinasCurso.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasDisciplinasCurso.Location = New System.Drawing.Point(54, 162)
        Me.chkTodasDisciplinasCurso.Name = "chkTodasDisciplinasCurso"
        Me.chkTodasDisciplinasCurso.Size = New System.Drawing.Size(170, 24)
        Me.chkTodasDisciplinasCurso.TabIndex = 3
        Me.chkTodasDisciplinasCurso.Text = "Todas as disciplinas do curso"
        Me.chkTodasDisciplinasCurso.Visible = False
        '
        'JEscolherIntervaloDatasProfissional
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkTodasDisciplinasCurso)
        Me.Controls.Add(Me.chkOrdemProcesso)
        Me.Controls.Add(Me.chkDataImpressao)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.CkWord)
        Me.Controls.Add(LblAte)
        Me.Controls.Add(LblDe)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(252, 229)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDataImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkOrdemProcesso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasDisciplinasCurso As Gizmox.WebGUI.Forms.CheckBox
End Class
