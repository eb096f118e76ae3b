Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherTipoFaltasP037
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
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbJustificadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbInjustificadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkDisciplinares = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMaterial = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkPontualidade = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.pnlEntreDatas = New Gizmox.WebGUI.Forms.Panel()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEntreDatas = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label3 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.pnlEntreDatas.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Label3.CustomTemplate = "TemporarioLegendas"
        Label3.ForeColor = System.Drawing.Color.Blue
        Label3.Location = New System.Drawing.Point(124, 16)
        Label3.Name = "Label2"
        Label3.Size = New System.Drawing.Size(27, 23)
        Label3.TabIndex = 6
        Label3.Text = "Até"
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(2, 15)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(24, 23)
        Label1.TabIndex = 5
        Label1.Text = "De"
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(209, 253)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 26)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbJustificadas
        '
        Me.CkbJustificadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbJustificadas.Checked = True
        Me.CkbJustificadas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbJustificadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbJustificadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbJustificadas.Location = New System.Drawing.Point(50, 35)
        Me.CkbJustificadas.Name = "CkbJustificadas"
        Me.CkbJustificadas.Size = New System.Drawing.Size(144, 24)
        Me.CkbJustificadas.TabIndex = 3
        Me.CkbJustificadas.Tag = "4"
        Me.CkbJustificadas.Text = "Faltas justificadas"
        '
        'CkbInjustificadas
        '
        Me.CkbInjustificadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbInjustificadas.Checked = True
        Me.CkbInjustificadas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbInjustificadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbInjustificadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbInjustificadas.Location = New System.Drawing.Point(50, 57)
        Me.CkbInjustificadas.Name = "CkbInjustificadas"
        Me.CkbInjustificadas.Size = New System.Drawing.Size(144, 24)
        Me.CkbInjustificadas.TabIndex = 4
        Me.CkbInjustificadas.Tag = "1"
        Me.CkbInjustificadas.Text = "Faltas injustificadas"
        '
        'ToolTip1
        '
        '
        'chkDisciplinares
        '
        Me.chkDisciplinares.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDisciplinares.Checked = True
        Me.chkDisciplinares.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDisciplinares.CustomTemplate = "TemporarioCheckBox"
        Me.chkDisciplinares.ForeColor = System.Drawing.Color.Blue
        Me.chkDisciplinares.Location = New System.Drawing.Point(50, 78)
        Me.chkDisciplinares.Name = "chkDisciplinares"
        Me.chkDisciplinares.Size = New System.Drawing.Size(144, 24)
        Me.chkDisciplinares.TabIndex = 4
        Me.chkDisciplinares.Tag = "3"
        Me.chkDisciplinares.Text = "Faltas disciplinares"
        '
        'chkMaterial
        '
        Me.chkMaterial.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMaterial.CustomTemplate = "TemporarioCheckBox"
        Me.chkMaterial.ForeColor = System.Drawing.Color.Blue
        Me.chkMaterial.Location = New System.Drawing.Point(50, 98)
        Me.chkMaterial.Name = "chkMaterial"
        Me.chkMaterial.Size = New System.Drawing.Size(144, 24)
        Me.chkMaterial.TabIndex = 4
        Me.chkMaterial.Tag = "2"
        Me.chkMaterial.Text = "Faltas material"
        '
        'chkPontualidade
        '
        Me.chkPontualidade.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPontualidade.CustomTemplate = "TemporarioCheckBox"
        Me.chkPontualidade.ForeColor = System.Drawing.Color.Blue
        Me.chkPontualidade.Location = New System.Drawing.Point(50, 118)
        Me.chkPontualidade.Name = "chkPontualidade"
        Me.chkPontualidade.Size = New System.Drawing.Size(144, 24)
        Me.chkPontualidade.TabIndex = 4
        Me.chkPontualidade.Tag = "5"
        Me.chkPontualidade.Text = "Faltas pontualidade"
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(156, 13)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(91, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(32, 13)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(88, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'pnlEntreDatas
        '
        Me.pnlEntreDatas.Controls.Add(Me.DTPDataFim)
        Me.pnlEntreDatas.Controls.Add(Label3)
        Me.pnlEntreDatas.Controls.Add(Me.DTPDataInicio)
        Me.pnlEntreDatas.Controls.Add(Label1)
        Me.pnlEntreDatas.Location = New System.Drawing.Point(9, 164)
        Me.pnlEntreDatas.Name = "pnlEntreDatas"
        Me.pnlEntreDatas.Size = New System.Drawing.Size(248, 47)
        Me.pnlEntreDatas.TabIndex = 5
        Me.pnlEntreDatas.Visible = False
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(49, 211)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(144, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Tag = "5"
        Me.chkExcel.Text = "Exportar para Excel"
        '
        'chkEntreDatas
        '
        Me.chkEntreDatas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEntreDatas.CustomTemplate = "TemporarioCheckBox"
        Me.chkEntreDatas.ForeColor = System.Drawing.Color.Blue
        Me.chkEntreDatas.Location = New System.Drawing.Point(49, 141)
        Me.chkEntreDatas.Name = "chkEntreDatas"
        Me.chkEntreDatas.Size = New System.Drawing.Size(144, 24)
        Me.chkEntreDatas.TabIndex = 4
        Me.chkEntreDatas.Tag = "5"
        Me.chkEntreDatas.Text = "Entre datas"
        '
        'JEscolherTipoFaltasP037
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkEntreDatas)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.pnlEntreDatas)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkPontualidade)
        Me.Controls.Add(Me.chkMaterial)
        Me.Controls.Add(Me.chkDisciplinares)
        Me.Controls.Add(Me.CkbInjustificadas)
        Me.Controls.Add(Me.CkbJustificadas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(281, 294)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlEntreDatas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbJustificadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbInjustificadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkDisciplinares As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMaterial As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkPontualidade As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents pnlEntreDatas As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEntreDatas As Gizmox.WebGUI.Forms.CheckBox
End Class
