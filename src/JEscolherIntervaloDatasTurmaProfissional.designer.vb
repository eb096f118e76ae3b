<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherIntervaloDatasTurmaProfissional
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkOrdemProcesso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkIncluirHoraInicioFim = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(46, 54)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(46, 89)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(34, 17)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(214, 273)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(85, 50)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(85, 85)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkTodasTurmas
        '
        Me.chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasTurmas.Location = New System.Drawing.Point(57, 15)
        Me.chkTodasTurmas.Name = "chkTodasTurmas"
        Me.chkTodasTurmas.Size = New System.Drawing.Size(166, 24)
        Me.chkTodasTurmas.TabIndex = 3
        Me.chkTodasTurmas.Text = "Todas as turmas"
        Me.ToolTip1.SetToolTip(Me.chkTodasTurmas, "Imprimir para todas as Turmas")
        '
        'chkOrdemProcesso
        '
        Me.chkOrdemProcesso.Checked = True
        Me.chkOrdemProcesso.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkOrdemProcesso.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemProcesso.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemProcesso.Location = New System.Drawing.Point(57, 202)
        Me.chkOrdemProcesso.Name = "chkOrdemProcesso"
        Me.chkOrdemProcesso.Size = New System.Drawing.Size(189, 24)
        Me.chkOrdemProcesso.TabIndex = 3
        Me.chkOrdemProcesso.Text = "Alunos por número de processo"
        Me.ToolTip1.SetToolTip(Me.chkOrdemProcesso, "Mostra os alunos com faltas pelo número de processo (sem esta opção os alunos ser" & _
        "ão apresentados por número de ordem)")
        Me.chkOrdemProcesso.Visible = False
        '
        'CkWord
        '
        Me.CkWord.CustomTemplate = "TemporarioCheckBox"
        Me.CkWord.ForeColor = System.Drawing.Color.Blue
        Me.CkWord.Location = New System.Drawing.Point(57, 141)
        Me.CkWord.Name = "CkWord"
        Me.CkWord.Size = New System.Drawing.Size(170, 24)
        Me.CkWord.TabIndex = 3
        Me.CkWord.Text = "Gerar documento Word"
        '
        'chkFCT
        '
        Me.chkFCT.Checked = True
        Me.chkFCT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(57, 113)
        Me.chkFCT.Name = "chkFCT"
        Me.chkFCT.Size = New System.Drawing.Size(164, 24)
        Me.chkFCT.TabIndex = 3
        Me.chkFCT.Text = "Incluir sumários FCT"
        '
        'chkDataImpressao
        '
        Me.chkDataImpressao.Checked = True
        Me.chkDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDataImpressao.CustomTemplate = "TemporarioCheckBox"
        Me.chkDataImpressao.ForeColor = System.Drawing.Color.Blue
        Me.chkDataImpressao.Location = New System.Drawing.Point(57, 170)
        Me.chkDataImpressao.Name = "chkDataImpressao"
        Me.chkDataImpressao.Size = New System.Drawing.Size(170, 24)
        Me.chkDataImpressao.TabIndex = 3
        Me.chkDataImpressao.Text = "Mostrar data de impressão"
        Me.chkDataImpressao.Visible = False
        '
        'chkIncluirHoraInicioFim
        '
        Me.chkIncluirHoraInicioFim.CustomTemplate = "TemporarioCheckBox"
        Me.chkIncluirHoraInicioFim.ForeColor = System.Drawing.Color.Blue
        Me.chkIncluirHoraInicioFim.Location = New System.Drawing.Point(57, 235)
        Me.chkIncluirHoraInicioFim.Name = "chkIncluirHoraInicioFim"
        Me.chkIncluirHoraInicioFim.Size = New System.Drawing.Size(189, 24)
        Me.chkIncluirHoraInicioFim.TabIndex = 3
        Me.chkIncluirHoraInicioFim.Text = "Incluir hora de início e fim"
        Me.ToolTip1.SetToolTip(Me.chkIncluirHoraInicioFim, "Mostra os alunos com faltas pelo número de processo (sem esta opção os alunos ser" & _
        "ão apresentados por número de ordem)")
        '
        'JEscolherIntervaloDatasTurmaProfissional
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkIncluirHoraInicioFim)
        Me.Controls.Add(Me.chkOrdemProcesso)
        Me.Controls.Add(Me.chkDataImpressao)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkFCT)
        Me.Controls.Add(Me.chkTodasTurmas)
        Me.Controls.Add(Me.CkWord)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(248, 307)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDataImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkOrdemProcesso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkIncluirHoraInicioFim As Gizmox.WebGUI.Forms.CheckBox
End Class
