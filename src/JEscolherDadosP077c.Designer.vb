<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP077c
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
        Me.CkbExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(236, 175)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbExcel
        '
        Me.CkbExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbExcel.CustomTemplate = "TemporarioCheckBox"
        Me.CkbExcel.ForeColor = System.Drawing.Color.Blue
        Me.CkbExcel.Location = New System.Drawing.Point(56, 109)
        Me.CkbExcel.Name = "CkbExcel"
        Me.CkbExcel.Size = New System.Drawing.Size(129, 24)
        Me.CkbExcel.TabIndex = 4
        Me.CkbExcel.Text = "Formato Excel"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(56, 140)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(129, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(49, 67)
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
        Label1.Location = New System.Drawing.Point(49, 32)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Sunday
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(96, 64)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Sunday
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(96, 29)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'JEscolherDadosP077c
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbExcel)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 209)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
End Class
