<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP006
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.CkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkNif = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox
        Dim label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label
        Dim label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        label1.CustomTemplate = "TemporarioLegendas"
        label1.ForeColor = System.Drawing.Color.Blue
        label1.Location = New System.Drawing.Point(36, 11)
        label1.Name = "Label1"
        label1.Size = New System.Drawing.Size(34, 16)
        label1.TabIndex = 5
        label1.Text = "De"
        '
        'Label2
        '
        label2.CustomTemplate = "TemporarioLegendas"
        label2.ForeColor = System.Drawing.Color.Blue
        label2.Location = New System.Drawing.Point(36, 47)
        label2.Name = "Label2"
        label2.Size = New System.Drawing.Size(34, 14)
        label2.TabIndex = 6
        label2.Text = "Até"
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(188, 179)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(77, 8)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(98, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(77, 43)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(98, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'CkTodasTurmas
        '
        Me.CkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.CkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasTurmas.Location = New System.Drawing.Point(35, 69)
        Me.CkTodasTurmas.Name = "CkTodasTurmas"
        Me.CkTodasTurmas.Size = New System.Drawing.Size(152, 24)
        Me.CkTodasTurmas.TabIndex = 3
        Me.CkTodasTurmas.Text = "Imprimir todas as turmas"
        '
        'chkNif
        '
        Me.chkNif.CustomTemplate = "TemporarioCheckBox"
        Me.chkNif.ForeColor = System.Drawing.Color.Blue
        Me.chkNif.Location = New System.Drawing.Point(35, 98)
        Me.chkNif.Name = "chkNif"
        Me.chkNif.Size = New System.Drawing.Size(152, 24)
        Me.chkNif.TabIndex = 3
        Me.chkNif.Text = "Imprimir NIF dos docentes"
        '
        'chkFCT
        '
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(35, 120)
        Me.chkFCT.Name = "chkFCT"
        Me.chkFCT.Size = New System.Drawing.Size(152, 40)
        Me.chkFCT.TabIndex = 3
        Me.chkFCT.Text = "Incluir Horas FCT (sumários do menu FCT)"
        '
        'JEscolherDadosP006
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkFCT)
        Me.Controls.Add(Me.chkNif)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.CkTodasTurmas)
        Me.Controls.Add(label2)
        Me.Controls.Add(label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(231, 213)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
	Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
	Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
	Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
	Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNif As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
End Class
