<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP009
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
        Me.chkHorasFCTSumariosNormais = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasRecuperadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkRecupPelaDataFalta = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkRecupPelaDataMedida = New Gizmox.WebGUI.Forms.CheckBox()
        Me.pnlTipoRecuperacao = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlFCT = New Gizmox.WebGUI.Forms.Panel()
        Me.chkIncluirFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.pnlTipoRecuperacao.SuspendLayout()
        Me.pnlFCT.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(29, 12)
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
        Label2.Location = New System.Drawing.Point(28, 43)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(34, 18)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(196, 285)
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
        Me.DTPDataInicio.Location = New System.Drawing.Point(67, 12)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(87, 21)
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
        Me.DTPDataFim.Location = New System.Drawing.Point(67, 41)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(87, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkHorasFCTSumariosNormais
        '
        Me.chkHorasFCTSumariosNormais.CustomTemplate = "TemporarioCheckBox"
        Me.chkHorasFCTSumariosNormais.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHorasFCTSumariosNormais.ForeColor = System.Drawing.Color.Blue
        Me.chkHorasFCTSumariosNormais.Location = New System.Drawing.Point(6, 6)
        Me.chkHorasFCTSumariosNormais.Name = "chkHorasFCTSumariosNormais"
        Me.chkHorasFCTSumariosNormais.Size = New System.Drawing.Size(194, 24)
        Me.chkHorasFCTSumariosNormais.TabIndex = 3
        Me.chkHorasFCTSumariosNormais.Text = "Incluir sumários (normais) de FCT"
        Me.ToolTip1.SetToolTip(Me.chkHorasFCTSumariosNormais, "Contabilizar os sumários de FCT escritos em ""Área Docente » Sumários""")
        '
        'chkFaltasRecuperadas
        '
        Me.chkFaltasRecuperadas.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasRecuperadas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFaltasRecuperadas.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasRecuperadas.Location = New System.Drawing.Point(43, 67)
        Me.chkFaltasRecuperadas.Name = "chkFaltasRecuperadas"
        Me.chkFaltasRecuperadas.Size = New System.Drawing.Size(167, 24)
        Me.chkFaltasRecuperadas.TabIndex = 3
        Me.chkFaltasRecuperadas.Text = "Incluir faltas recuperadas"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(43, 231)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(152, 24)
        Me.chkExcel.TabIndex = 3
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkTodasTurmas
        '
        Me.chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasTurmas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasTurmas.Location = New System.Drawing.Point(43, 255)
        Me.chkTodasTurmas.Name = "chkTodasTurmas"
        Me.chkTodasTurmas.Size = New System.Drawing.Size(169, 24)
        Me.chkTodasTurmas.TabIndex = 3
        Me.chkTodasTurmas.Text = "Imprimir todas as turmas"
        '
        'chkRecupPelaDataFalta
        '
        Me.chkRecupPelaDataFalta.CustomTemplate = "TemporarioCheckBox"
        Me.chkRecupPelaDataFalta.ForeColor = System.Drawing.Color.Blue
        Me.chkRecupPelaDataFalta.Location = New System.Drawing.Point(24, 26)
        Me.chkRecupPelaDataFalta.Name = "chkRecupPelaDataFalta"
        Me.chkRecupPelaDataFalta.Size = New System.Drawing.Size(155, 24)
        Me.chkRecupPelaDataFalta.TabIndex = 3
        Me.chkRecupPelaDataFalta.Text = "Pela data da falta"
        '
        'chkRecupPelaDataMedida
        '
        Me.chkRecupPelaDataMedida.Checked = True
        Me.chkRecupPelaDataMedida.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkRecupPelaDataMedida.CustomTemplate = "TemporarioCheckBox"
        Me.chkRecupPelaDataMedida.ForeColor = System.Drawing.Color.Blue
        Me.chkRecupPelaDataMedida.Location = New System.Drawing.Point(24, 2)
        Me.chkRecupPelaDataMedida.Name = "chkRecupPelaDataMedida"
        Me.chkRecupPelaDataMedida.Size = New System.Drawing.Size(155, 24)
        Me.chkRecupPelaDataMedida.TabIndex = 3
        Me.chkRecupPelaDataMedida.Text = "Pela data da medida"
        '
        'pnlTipoRecuperacao
        '
        Me.pnlTipoRecuperacao.Controls.Add(Me.chkRecupPelaDataFalta)
        Me.pnlTipoRecuperacao.Controls.Add(Me.chkRecupPelaDataMedida)
        Me.pnlTipoRecuperacao.Location = New System.Drawing.Point(43, 91)
        Me.pnlTipoRecuperacao.Name = "pnlTipoRecuperacao"
        Me.pnlTipoRecuperacao.Size = New System.Drawing.Size(187, 53)
        Me.pnlTipoRecuperacao.TabIndex = 5
        Me.pnlTipoRecuperacao.Visible = False
        '
        'pnlFCT
        '
        Me.pnlFCT.Controls.Add(Me.chkHorasFCTSumariosNormais)
        Me.pnlFCT.Location = New System.Drawing.Point(58, 185)
        Me.pnlFCT.Name = "pnlFCT"
        Me.pnlFCT.Size = New System.Drawing.Size(205, 36)
        Me.pnlFCT.TabIndex = 7
        '
        'chkIncluirFCT
        '
        Me.chkIncluirFCT.Checked = True
        Me.chkIncluirFCT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkIncluirFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkIncluirFCT.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkIncluirFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkIncluirFCT.Location = New System.Drawing.Point(43, 155)
        Me.chkIncluirFCT.Name = "chkIncluirFCT"
        Me.chkIncluirFCT.Size = New System.Drawing.Size(152, 24)
        Me.chkIncluirFCT.TabIndex = 3
        Me.chkIncluirFCT.Text = "Incluir disciplina de FCT"
        '
        'JEscolherDadosP009
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkIncluirFCT)
        Me.Controls.Add(Me.pnlFCT)
        Me.Controls.Add(Me.pnlTipoRecuperacao)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkTodasTurmas)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkFaltasRecuperadas)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(272, 322)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlTipoRecuperacao.ResumeLayout(False)
        Me.pnlFCT.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkFaltasRecuperadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkHorasFCTSumariosNormais As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkRecupPelaDataFalta As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkRecupPelaDataMedida As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents pnlTipoRecuperacao As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlFCT As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents chkIncluirFCT As Gizmox.WebGUI.Forms.CheckBox
End Class
