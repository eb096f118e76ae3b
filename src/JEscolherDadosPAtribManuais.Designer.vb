<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP103
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbPDF = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkIntervaloDatas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.pnlIntervaloDatas = New Gizmox.WebGUI.Forms.Panel()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.pnlIntervaloDatas.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(11, 3)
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
        Label2.Location = New System.Drawing.Point(140, 2)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(25, 18)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(256, 173)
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
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(49, 1)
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
        Me.DTPDataFim.Location = New System.Drawing.Point(175, 1)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkWord
        '
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(87, 66)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(144, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'CkbExcel
        '
        Me.CkbExcel.CustomTemplate = "TemporarioCheckBox"
        Me.CkbExcel.ForeColor = System.Drawing.Color.Blue
        Me.CkbExcel.Location = New System.Drawing.Point(87, 39)
        Me.CkbExcel.Name = "CkbExcel"
        Me.CkbExcel.Size = New System.Drawing.Size(144, 24)
        Me.CkbExcel.TabIndex = 4
        Me.CkbExcel.Text = "Formato Excel"
        '
        'CkbPDF
        '
        Me.CkbPDF.Checked = True
        Me.CkbPDF.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbPDF.CustomTemplate = "TemporarioCheckBox"
        Me.CkbPDF.ForeColor = System.Drawing.Color.Blue
        Me.CkbPDF.Location = New System.Drawing.Point(87, 14)
        Me.CkbPDF.Name = "CkbPDF"
        Me.CkbPDF.Size = New System.Drawing.Size(144, 24)
        Me.CkbPDF.TabIndex = 3
        Me.CkbPDF.Text = "Formato PDF"
        '
        'chkIntervaloDatas
        '
        Me.chkIntervaloDatas.CustomTemplate = "TemporarioCheckBox"
        Me.chkIntervaloDatas.ForeColor = System.Drawing.Color.Blue
        Me.chkIntervaloDatas.Location = New System.Drawing.Point(87, 94)
        Me.chkIntervaloDatas.Name = "chkIntervaloDatas"
        Me.chkIntervaloDatas.Size = New System.Drawing.Size(144, 24)
        Me.chkIntervaloDatas.TabIndex = 4
        Me.chkIntervaloDatas.Text = "Intervalo de datas"
        '
        'pnlIntervaloDatas
        '
        Me.pnlIntervaloDatas.AutoSizeMode = Gizmox.WebGUI.Forms.AutoSizeMode.GrowAndShrink
        Me.pnlIntervaloDatas.Controls.Add(Me.DTPDataFim)
        Me.pnlIntervaloDatas.Controls.Add(Me.DTPDataInicio)
        Me.pnlIntervaloDatas.Controls.Add(Label1)
        Me.pnlIntervaloDatas.Controls.Add(Label2)
        Me.pnlIntervaloDatas.Location = New System.Drawing.Point(3, 130)
        Me.pnlIntervaloDatas.Name = "pnlIntervaloDatas"
        Me.pnlIntervaloDatas.Size = New System.Drawing.Size(276, 25)
        Me.pnlIntervaloDatas.TabIndex = 7
        '
        'JEscolherDadosP103
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.pnlIntervaloDatas)
        Me.Controls.Add(Me.chkIntervaloDatas)
        Me.Controls.Add(Me.CkbPDF)
        Me.Controls.Add(Me.CkbExcel)
        Me.Controls.Add(Me.chkWord)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(290, 211)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlIntervaloDatas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbPDF As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkIntervaloDatas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents pnlIntervaloDatas As Gizmox.WebGUI.Forms.Panel
End Class

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP105
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.CkbCelulasHorario = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(245, 56)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbCelulasHorario
        '
        Me.CkbCelulasHorario.CustomTemplate = "TemporarioCheckBox"
        Me.CkbCelulasHorario.ForeColor = System.Drawing.Color.Blue
        Me.CkbCelulasHorario.Location = New System.Drawing.Point(9, 18)
        Me.CkbCelulasHorario.Name = "CkbCelulasHorario"
        Me.CkbCelulasHorario.Size = New System.Drawing.Size(261, 24)
        Me.CkbCelulasHorario.TabIndex = 4
        Me.CkbCelulasHorario.Text = "Mostrar número de aulas a criar no horário"
        '
        'JEscolherDadosP105
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.CkbCelulasHorario)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(290, 106)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub 'InitializeComponent
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkbCelulasHorario As Gizmox.WebGUI.Forms.CheckBox
End Class
