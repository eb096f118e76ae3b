<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP090
    Inherits InovarMais.Core.Web.FormBase

    Private components As System.ComponentModel.IContainer

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    'Gizmox.WebGUI.Forms Form Overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Gizmox.WebGUI.Forms Required by the Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.CkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label3 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(44, 15)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Label3.CustomTemplate = "TemporarioLegendas"
        Label3.ForeColor = System.Drawing.Color.Blue
        Label3.Location = New System.Drawing.Point(44, 50)
        Label3.Name = "Label2"
        Label3.Size = New System.Drawing.Size(34, 17)
        Label3.TabIndex = 6
        Label3.Text = "Até"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(214, 112)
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
        'CkTodasTurmas
        '
        Me.CkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.CkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasTurmas.Location = New System.Drawing.Point(54, 78)
        Me.CkTodasTurmas.Name = "CkTodasTurmas"
        Me.CkTodasTurmas.Size = New System.Drawing.Size(181, 24)
        Me.CkTodasTurmas.TabIndex = 3
        Me.CkTodasTurmas.Text = "Gerar para todas as turmas"
        '
        'JEscolherDadosP090
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.CkTodasTurmas)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(252, 145)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
End Class
