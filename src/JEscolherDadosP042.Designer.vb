Imports System.Drawing
Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP042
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
        BtImprimir = New Button()
        DTPDataInicio = New DateTimePicker()
        DTPDataFim = New DateTimePicker()
        ToolTip1 = New ToolTip()
        chkHorasFCTSumariosNormais = New CheckBox()
        chkAssiduidadeFCT = New CheckBox()
        chkFaltasRecuperadas = New CheckBox()
        chkNumHoras = New CheckBox()
        chkMinimoFaltas = New CheckBox()
        pnlFaltas = New Panel()
        txtFaltas = New TextBox()
        chkTodasTurmas = New CheckBox()
        chkRecupPelaDataFalta = New CheckBox()
        chkRecupPelaDataMedida = New CheckBox()
        pnlTipoRecuperacao = New Panel()
        chkOrdemAlfabetica = New CheckBox()
        chkExcel = New CheckBox()
        chkSabado = New CheckBox()
        Dim Label1 As Label = New Label()
        Dim Label2 As Label = New Label()
        Dim Label3 As Label = New Label()
        Dim Label5 As Label = New Label()
        pnlFaltas.SuspendLayout()
        pnlTipoRecuperacao.SuspendLayout()
        SuspendLayout()
        ' 
        ' Label1
        ' 
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = Color.Blue
        Label1.Location = New Point(30, 20)
        Label1.Name = "Label1"
        Label1.Size = New Size(34, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label2
        ' 
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = Color.Blue
        Label2.Location = New Point(30, 48)
        Label2.Name = "Label2"
        Label2.Size = New Size(34, 17)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' Label3
        ' 
        Label3.CustomTemplate = "LegendasFonteECor"
        Label3.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label3.ForeColor = Color.Blue
        Label3.Location = New Point(6, 9)
        Label3.Name = "Label3"
        Label3.Size = New Size(31, 19)
        Label3.TabIndex = 6
        Label3.Text = "Com"
        ' 
        ' Label5
        ' 
        Label5.CustomTemplate = "LegendasFonteECor"
        Label5.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        Label5.ForeColor = Color.Blue
        Label5.Location = New Point(57, 9)
        Label5.Name = "Label5"
        Label5.Size = New Size(194, 19)
        Label5.TabIndex = 6
        Label5.Text = "faltas no dia perde direito a subsídio"
        ' 
        ' BtImprimir
        ' 
        BtImprimir.Anchor = AnchorStyles.Bottom Or AnchorStyles.Left
        BtImprimir.BackColor = Color.White
        BtImprimir.CustomTemplate = "BtImprime_Style"
        BtImprimir.Font = New Font("Tahoma", 8.25F, FontStyle.Bold, GraphicsUnit.Point, CByte(0))
        BtImprimir.ForeColor = Color.Blue
        BtImprimir.Location = New Point(230, 422)
        BtImprimir.Name = "BtImprimir"
        BtImprimir.Size = New Size(25, 25)
        BtImprimir.TabIndex = 0
        BtImprimir.Text = "I"
        ToolTip1.SetToolTip(BtImprimir, "Imprimir")
        ' 
        ' DTPDataInicio
        ' 
        DTPDataInicio.BorderColor = New BorderColor(Color.DarkGray)
        DTPDataInicio.BorderStyle = BorderStyle.FixedSingle
        DTPDataInicio.CalendarFirstDayOfWeek = Day.Default
        DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        DTPDataInicio.CustomStyle = "dd-mm-yy"
        DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        DTPDataInicio.ForeColor = Color.FromArgb(CByte(40), CByte(81), CByte(122))
        DTPDataInicio.Format = DateTimePickerFormat.Custom
        DTPDataInicio.Location = New Point(68, 16)
        DTPDataInicio.Name = "DTPDataInicio"
        DTPDataInicio.Size = New Size(87, 21)
        DTPDataInicio.TabIndex = 3
        ' 
        ' DTPDataFim
        ' 
        DTPDataFim.BorderColor = New BorderColor(Color.DarkGray)
        DTPDataFim.BorderStyle = BorderStyle.FixedSingle
        DTPDataFim.CalendarFirstDayOfWeek = Day.Default
        DTPDataFim.CustomFormat = "dd-MM-yyyy"
        DTPDataFim.CustomStyle = "dd-mm-yy"
        DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        DTPDataFim.ForeColor = Color.FromArgb(CByte(40), CByte(81), CByte(122))
        DTPDataFim.Format = DateTimePickerFormat.Custom
        DTPDataFim.Location = New Point(68, 45)
        DTPDataFim.Name = "DTPDataFim"
        DTPDataFim.Size = New Size(87, 21)
        DTPDataFim.TabIndex = 4
        ' 
        ' chkHorasFCTSumariosNormais
        ' 
        chkHorasFCTSumariosNormais.CustomTemplate = "TemporarioCheckBox"
        chkHorasFCTSumariosNormais.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkHorasFCTSumariosNormais.ForeColor = Color.Blue
        chkHorasFCTSumariosNormais.Location = New Point(44, 225)
        chkHorasFCTSumariosNormais.Name = "chkHorasFCTSumariosNormais"
        chkHorasFCTSumariosNormais.Size = New Size(194, 24)
        chkHorasFCTSumariosNormais.TabIndex = 3
        chkHorasFCTSumariosNormais.Text = "Incluir sumários (normais) de FCT"
        ToolTip1.SetToolTip(chkHorasFCTSumariosNormais, "Contabilizar os sumários de FCT escritos em 'Área Docente » Sumários'")
        ' 
        ' chkAssiduidadeFCT
        ' 
        chkAssiduidadeFCT.Checked = True
        chkAssiduidadeFCT.CheckState = CheckState.Checked
        chkAssiduidadeFCT.CustomTemplate = "TemporarioCheckBox"
        chkAssiduidadeFCT.Font = New Font("Trebuchet MS", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CByte(0))
        chkAssiduidadeFCT.ForeColor = Color.Blue
        chkAssiduidadeFCT.Location = New Point(44, 256)
        chkAssiduidadeFCT.Name = "chkAssiduidadeFCT"
        chkAssiduidadeFCT.Size = New Size(215, 24)
        chkAssiduidadeFCT.TabIndex = 3
        chkAssiduidadeFCT.Text = "Incluir horas de assiduidade de FCT"
        ToolTip1.SetToolTip(chkAssiduidadeFCT, "Contabilizar as horas registadas no menu de assiduidade de FCT")
        ' 
        ' chkFaltasRecuperadas
        ' 
        chkFaltasRecuperadas.CustomTemplate = "TemporarioCheckBox"
        chkFaltasRecuperadas.ForeColor = Color.Blue
        chkFaltasRecuperadas.Location = New Point(44, 71)
        chkFaltasRecuperadas.Name = "chkFaltasRecuperadas"
        chkFaltasRecuperadas.Size = New Size(170, 24)
        chkFaltasRecuperadas.TabIndex = 3
        chkFaltasRecuperadas.Text = "Incluir faltas recuperadas"
        ' 
        ' chkNumHoras
        ' 
        chkNumHoras.Checked = True
        chkNumHoras.CheckState = CheckState.Checked
        chkNumHoras.CustomTemplate = "TemporarioCheckBox"
        chkNumHoras.ForeColor = Color.Blue
        chkNumHoras.Location = New Point(44, 151)
        chkNumHoras.Name = "chkNumHoras"
        chkNumHoras.Size = New Size(170, 24)
        chkNumHoras.TabIndex = 3
        chkNumHoras.Text = "Validar nº mínimo de horas"
        ' 
        ' chkMinimoFaltas
        ' 
        chkMinimoFaltas.CustomTemplate = "TemporarioCheckBox"
        chkMinimoFaltas.ForeColor = Color.Blue
        chkMinimoFaltas.Location = New Point(44, 199)
        chkMinimoFaltas.Name = "chkMinimoFaltas"
        chkMinimoFaltas.Size = New Size(170, 24)
        chkMinimoFaltas.TabIndex = 3
        chkMinimoFaltas.Text = "Validar número de faltas"
        ' 
        ' pnlFaltas
        ' 
        pnlFaltas.BorderColor = New BorderColor(Color.DarkGray)
        pnlFaltas.BorderStyle = BorderStyle.FixedSingle
        pnlFaltas.Controls.Add(txtFaltas)
        pnlFaltas.Controls.Add(Label5)
        pnlFaltas.Controls.Add(Label3)
        pnlFaltas.ForeColor = Color.Transparent
        pnlFaltas.Location = New Point(4, 372)
        pnlFaltas.Name = "pnlFaltas"
        pnlFaltas.Size = New Size(251, 37)
        pnlFaltas.TabIndex = 7
        pnlFaltas.Visible = False
        ' 
        ' txtFaltas
        ' 
        txtFaltas.AllowDrag = False
        txtFaltas.BorderStyle = BorderStyle.FixedSingle
        txtFaltas.ForeColor = Color.DimGray
        txtFaltas.Location = New Point(33, 7)
        txtFaltas.Margin = New Padding(0)
        txtFaltas.MaxLength = 2
        txtFaltas.Name = "txtFaltas"
        txtFaltas.Size = New Size(22, 20)
        txtFaltas.TabIndex = 0
        txtFaltas.TextAlign = HorizontalAlignment.Center
        ' 
        ' chkTodasTurmas
        ' 
        chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        chkTodasTurmas.ForeColor = Color.Blue
        chkTodasTurmas.Location = New Point(44, 175)
        chkTodasTurmas.Name = "chkTodasTurmas"
        chkTodasTurmas.Size = New Size(170, 24)
        chkTodasTurmas.TabIndex = 3
        chkTodasTurmas.Text = "Imprimir todas as turmas"
        ' 
        ' chkRecupPelaDataFalta
        ' 
        chkRecupPelaDataFalta.CustomTemplate = "TemporarioCheckBox"
        chkRecupPelaDataFalta.ForeColor = Color.Blue
        chkRecupPelaDataFalta.Location = New Point(24, 26)
        chkRecupPelaDataFalta.Name = "chkRecupPelaDataFalta"
        chkRecupPelaDataFalta.Size = New Size(155, 24)
        chkRecupPelaDataFalta.TabIndex = 3
        chkRecupPelaDataFalta.Text = "Pela data da falta"
        ' 
        ' chkRecupPelaDataMedida
        ' 
        chkRecupPelaDataMedida.Checked = True
        chkRecupPelaDataMedida.CheckState = CheckState.Checked
        chkRecupPelaDataMedida.CustomTemplate = "TemporarioCheckBox"
        chkRecupPelaDataMedida.ForeColor = Color.Blue
        chkRecupPelaDataMedida.Location = New Point(24, 2)
        chkRecupPelaDataMedida.Name = "chkRecupPelaDataMedida"
        chkRecupPelaDataMedida.Size = New Size(155, 24)
        chkRecupPelaDataMedida.TabIndex = 3
        chkRecupPelaDataMedida.Text = "Pela data da medida"
        ' 
        ' pnlTipoRecuperacao
        ' 
        pnlTipoRecuperacao.Controls.Add(chkRecupPelaDataFalta)
        pnlTipoRecuperacao.Controls.Add(chkRecupPelaDataMedida)
        pnlTipoRecuperacao.Location = New Point(44, 95)
        pnlTipoRecuperacao.Name = "pnlTipoRecuperacao"
        pnlTipoRecuperacao.Size = New Size(187, 53)
        pnlTipoRecuperacao.TabIndex = 5
        pnlTipoRecuperacao.Visible = False
        ' 
        ' chkOrdemAlfabetica
        ' 
        chkOrdemAlfabetica.Checked = True
        chkOrdemAlfabetica.CheckState = CheckState.Checked
        chkOrdemAlfabetica.CustomTemplate = "TemporarioCheckBox"
        chkOrdemAlfabetica.ForeColor = Color.Blue
        chkOrdemAlfabetica.Location = New Point(44, 286)
        chkOrdemAlfabetica.Name = "chkOrdemAlfabetica"
        chkOrdemAlfabetica.Size = New Size(170, 24)
        chkOrdemAlfabetica.TabIndex = 3
        chkOrdemAlfabetica.Text = "Ordenar alfabeticamente"
        ' 
        ' chkExcel
        ' 
        chkExcel.CustomTemplate = "TemporarioCheckBox"
        chkExcel.ForeColor = Color.Blue
        chkExcel.Location = New Point(44, 345)
        chkExcel.Name = "chkExcel"
        chkExcel.Size = New Size(149, 24)
        chkExcel.TabIndex = 4
        chkExcel.Text = "Imprimir em Excel"
        ' 
        ' chkSabado
        ' 
        chkSabado.CustomTemplate = "TemporarioCheckBox"
        chkSabado.ForeColor = Color.Blue
        chkSabado.Location = New Point(44, 315)
        chkSabado.Name = "chkSabado"
        chkSabado.Size = New Size(149, 24)
        chkSabado.TabIndex = 4
        chkSabado.Text = "Incluir Sábados"
        ' 
        ' JEscolherDadosP042
        ' 
        BackColor = Color.LightSteelBlue
        BorderColor = New BorderColor(Color.Blue)
        BorderStyle = BorderStyle.FixedSingle
        BorderWidth = New BorderWidth(3)
        Controls.Add(chkSabado)
        Controls.Add(chkAssiduidadeFCT)
        Controls.Add(chkExcel)
        Controls.Add(chkOrdemAlfabetica)
        Controls.Add(pnlTipoRecuperacao)
        Controls.Add(chkHorasFCTSumariosNormais)
        Controls.Add(BtImprimir)
        Controls.Add(chkTodasTurmas)
        Controls.Add(pnlFaltas)
        Controls.Add(chkMinimoFaltas)
        Controls.Add(chkNumHoras)
        Controls.Add(chkFaltasRecuperadas)
        Controls.Add(Label2)
        Controls.Add(Label1)
        Controls.Add(DTPDataFim)
        Controls.Add(DTPDataInicio)
        CustomTemplate = "PopUpMove"
        FormBorderStyle = FormBorderStyle.None
        Size = New Size(276, 461)
        Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        pnlFaltas.ResumeLayout(False)
        pnlTipoRecuperacao.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents BtImprimir As Button
    Friend WithEvents DTPDataInicio As DateTimePicker
    Friend WithEvents DTPDataFim As DateTimePicker
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents chkFaltasRecuperadas As CheckBox
    Friend WithEvents chkNumHoras As CheckBox
    Friend WithEvents chkMinimoFaltas As CheckBox
    Friend WithEvents pnlFaltas As Panel
    Friend WithEvents txtFaltas As TextBox
    Friend WithEvents chkTodasTurmas As CheckBox
    Friend WithEvents chkHorasFCTSumariosNormais As CheckBox
    Friend WithEvents chkRecupPelaDataFalta As CheckBox
    Friend WithEvents chkRecupPelaDataMedida As CheckBox
    Friend WithEvents pnlTipoRecuperacao As Panel
    Friend WithEvents chkOrdemAlfabetica As CheckBox
    Friend WithEvents chkExcel As CheckBox
    Friend WithEvents chkAssiduidadeFCT As CheckBox
    Friend WithEvents chkSabado As CheckBox
End Class
