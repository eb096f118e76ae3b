<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP095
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
        Me.CkComFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemRegistos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEntreDatas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.pnlDatas = New Gizmox.WebGUI.Forms.Panel()
        Me.chkAssinaturas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDatasDescendentes = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.pnlDatas.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(0, 36)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(34, 17)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(-1, 6)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(214, 296)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkComFaltas
        '
        Me.CkComFaltas.CustomTemplate = "TemporarioCheckBox"
        Me.CkComFaltas.ForeColor = System.Drawing.Color.Blue
        Me.CkComFaltas.Location = New System.Drawing.Point(43, 23)
        Me.CkComFaltas.Name = "CkComFaltas"
        Me.CkComFaltas.Size = New System.Drawing.Size(136, 24)
        Me.CkComFaltas.TabIndex = 3
        Me.CkComFaltas.Text = "Incluir dias de Faltas"
        '
        'chkSemRegistos
        '
        Me.chkSemRegistos.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemRegistos.ForeColor = System.Drawing.Color.Blue
        Me.chkSemRegistos.Location = New System.Drawing.Point(43, 58)
        Me.chkSemRegistos.Name = "chkSemRegistos"
        Me.chkSemRegistos.Size = New System.Drawing.Size(136, 24)
        Me.chkSemRegistos.TabIndex = 3
        Me.chkSemRegistos.Text = "Registo em Branco"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(43, 183)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(136, 24)
        Me.chkExcel.TabIndex = 3
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkEntreDatas
        '
        Me.chkEntreDatas.CustomTemplate = "TemporarioCheckBox"
        Me.chkEntreDatas.ForeColor = System.Drawing.Color.Blue
        Me.chkEntreDatas.Location = New System.Drawing.Point(43, 96)
        Me.chkEntreDatas.Name = "chkEntreDatas"
        Me.chkEntreDatas.Size = New System.Drawing.Size(136, 24)
        Me.chkEntreDatas.TabIndex = 3
        Me.chkEntreDatas.Text = "Entre datas"
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(38, 33)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(37, 3)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'pnlDatas
        '
        Me.pnlDatas.Controls.Add(Me.DTPDataInicio)
        Me.pnlDatas.Controls.Add(Me.DTPDataFim)
        Me.pnlDatas.Controls.Add(Label1)
        Me.pnlDatas.Controls.Add(Label2)
        Me.pnlDatas.Location = New System.Drawing.Point(43, 120)
        Me.pnlDatas.Name = "pnlDatas"
        Me.pnlDatas.Size = New System.Drawing.Size(132, 57)
        Me.pnlDatas.TabIndex = 7
        Me.pnlDatas.Visible = False
        '
        'chkAssinaturas
        '
        Me.chkAssinaturas.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturas.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturas.Location = New System.Drawing.Point(43, 217)
        Me.chkAssinaturas.Name = "chkAssinaturas"
        Me.chkAssinaturas.Size = New System.Drawing.Size(206, 31)
        Me.chkAssinaturas.TabIndex = 3
        Me.chkAssinaturas.Text = "Imprimir com assinaturas do Tutor da Empresa e Orientador da Escola"
        '
        'chkDatasDescendentes
        '
        Me.chkDatasDescendentes.Checked = True
        Me.chkDatasDescendentes.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDatasDescendentes.CustomTemplate = "TemporarioCheckBox"
        Me.chkDatasDescendentes.ForeColor = System.Drawing.Color.Blue
        Me.chkDatasDescendentes.Location = New System.Drawing.Point(43, 257)
        Me.chkDatasDescendentes.Name = "chkDatasDescendentes"
        Me.chkDatasDescendentes.Size = New System.Drawing.Size(136, 24)
        Me.chkDatasDescendentes.TabIndex = 3
        Me.chkDatasDescendentes.Text = "Datas descendentes"
        '
        'JEscolherDadosP095
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkDatasDescendentes)
        Me.Controls.Add(Me.chkAssinaturas)
        Me.Controls.Add(Me.pnlDatas)
        Me.Controls.Add(Me.chkEntreDatas)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkSemRegistos)
        Me.Controls.Add(Me.CkComFaltas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(261, 337)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlDatas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkComFaltas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemRegistos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEntreDatas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents pnlDatas As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents chkAssinaturas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDatasDescendentes As Gizmox.WebGUI.Forms.CheckBox
End Class
