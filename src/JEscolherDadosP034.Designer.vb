<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP034
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button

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
        Me.chkNomeReduzido = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAulas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkApoios = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDocentesExternos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cmbAnos = New Gizmox.WebGUI.Forms.ComboBox()
        Me.chkSumariosFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Dim label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim label11 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'label2
        '
        label2.CustomTemplate = "TemporarioLegendas"
        label2.ForeColor = System.Drawing.Color.Blue
        label2.Location = New System.Drawing.Point(40, 13)
        label2.Name = "Label1"
        label2.Size = New System.Drawing.Size(34, 23)
        label2.TabIndex = 5
        label2.Text = "De"
        '
        'label1
        '
        label1.CustomTemplate = "TemporarioLegendas"
        label1.ForeColor = System.Drawing.Color.Blue
        label1.Location = New System.Drawing.Point(40, 48)
        label1.Name = "Label2"
        label1.Size = New System.Drawing.Size(34, 23)
        label1.TabIndex = 6
        label1.Text = "Até"
        '
        'label11
        '
        label11.CustomTemplate = "TemporarioLegendas"
        label11.ForeColor = System.Drawing.Color.Blue
        label11.Location = New System.Drawing.Point(38, 222)
        label11.Name = "Label3"
        label11.Size = New System.Drawing.Size(80, 17)
        label11.TabIndex = 5
        label11.Text = "Anos escolares"
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(233, 268)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 6
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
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
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.DdMmYyyy
        Me.DTPDataInicio.Location = New System.Drawing.Point(86, 9)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataInicio.TabIndex = 0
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
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.DdMmYyyy
        Me.DTPDataFim.Location = New System.Drawing.Point(86, 44)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataFim.TabIndex = 1
        '
        'chkNomeReduzido
        '
        Me.chkNomeReduzido.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNomeReduzido.Checked = True
        Me.chkNomeReduzido.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkNomeReduzido.CustomTemplate = "TemporarioCheckBox"
        Me.chkNomeReduzido.ForeColor = System.Drawing.Color.Blue
        Me.chkNomeReduzido.Location = New System.Drawing.Point(36, 126)
        Me.chkNomeReduzido.Name = "chkNomeReduzido"
        Me.chkNomeReduzido.Size = New System.Drawing.Size(177, 24)
        Me.chkNomeReduzido.TabIndex = 4
        Me.chkNomeReduzido.Text = "Imprimir nome reduzido"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(36, 247)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(177, 24)
        Me.chkExcel.TabIndex = 5
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkAulas
        '
        Me.chkAulas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAulas.Checked = True
        Me.chkAulas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkAulas.CustomTemplate = "TemporarioCheckBox"
        Me.chkAulas.ForeColor = System.Drawing.Color.Blue
        Me.chkAulas.Location = New System.Drawing.Point(36, 78)
        Me.chkAulas.Name = "chkAulas"
        Me.chkAulas.Size = New System.Drawing.Size(177, 24)
        Me.chkAulas.TabIndex = 2
        Me.chkAulas.Text = "Componente letiva"
        '
        'chkApoios
        '
        Me.chkApoios.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkApoios.CustomTemplate = "TemporarioCheckBox"
        Me.chkApoios.ForeColor = System.Drawing.Color.Blue
        Me.chkApoios.Location = New System.Drawing.Point(36, 102)
        Me.chkApoios.Name = "chkApoios"
        Me.chkApoios.Size = New System.Drawing.Size(177, 24)
        Me.chkApoios.TabIndex = 3
        Me.chkApoios.Text = "Componente não letiva"
        '
        'chkDocentesExternos
        '
        Me.chkDocentesExternos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDocentesExternos.CustomTemplate = "TemporarioCheckBox"
        Me.chkDocentesExternos.ForeColor = System.Drawing.Color.Blue
        Me.chkDocentesExternos.Location = New System.Drawing.Point(36, 189)
        Me.chkDocentesExternos.Name = "chkDocentesExternos"
        Me.chkDocentesExternos.Size = New System.Drawing.Size(177, 24)
        Me.chkDocentesExternos.TabIndex = 3
        Me.chkDocentesExternos.Text = "Só docentes externos"
        '
        'cmbAnos
        '
        Me.cmbAnos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbAnos.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbAnos.CustomTemplate = "TemporarioComboBox"
        Me.cmbAnos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAnos.ForeColor = System.Drawing.Color.DimGray
        Me.cmbAnos.Location = New System.Drawing.Point(121, 219)
        Me.cmbAnos.MaxDropDownItems = 12
        Me.cmbAnos.Name = "cmbAnos"
        Me.cmbAnos.Size = New System.Drawing.Size(92, 21)
        Me.cmbAnos.TabIndex = 4
        '
        'chkSumariosFCT
        '
        Me.chkSumariosFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSumariosFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkSumariosFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkSumariosFCT.Location = New System.Drawing.Point(35, 152)
        Me.chkSumariosFCT.Name = "chkSumariosFCT"
        Me.chkSumariosFCT.Size = New System.Drawing.Size(177, 34)
        Me.chkSumariosFCT.TabIndex = 3
        Me.chkSumariosFCT.Text = "Incluir sumários de FCT (registados no menu FCT)"
        '
        'JEscolherDadosP034
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkSumariosFCT)
        Me.Controls.Add(Me.cmbAnos)
        Me.Controls.Add(label11)
        Me.Controls.Add(Me.chkDocentesExternos)
        Me.Controls.Add(Me.chkApoios)
        Me.Controls.Add(Me.chkAulas)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkNomeReduzido)
        Me.Controls.Add(label1)
        Me.Controls.Add(label2)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 300)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkNomeReduzido As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAulas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkApoios As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDocentesExternos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cmbAnos As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents chkSumariosFCT As Gizmox.WebGUI.Forms.CheckBox
End Class
