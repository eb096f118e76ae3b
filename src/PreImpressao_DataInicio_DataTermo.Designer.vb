<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DataInicio_DataTermo
    Inherits InovarMais.Core.Web.UserControlBase

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Control Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Control Designer
    ' It can be modified using the Control Designer.
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gb = New Gizmox.WebGUI.Forms.GroupBox()
        Me.dtpTermo = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.dtpInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.lblDe = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.gb.SuspendLayout
        Me.SuspendLayout
        '
        'Label1
        '
        Label1.CustomTemplate = "LegendasFonteECor"
        Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(160, 21)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(23, 23)
        Label1.TabIndex = 5
        Label1.Text = "até"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Label2.CustomTemplate = "LegendasFonteECor"
        Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(10, 21)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(25, 23)
        Label2.TabIndex = 5
        Label2.Text = "De"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gb
        '
        Me.gb.Controls.Add(Label2)
        Me.gb.Controls.Add(Label1)
        Me.gb.Controls.Add(Me.dtpTermo)
        Me.gb.Controls.Add(Me.dtpInicio)
        Me.gb.CustomTemplate = "TemporarioTitulo"
        Me.gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.gb.ForeColor = System.Drawing.Color.Blue
        Me.gb.Location = New System.Drawing.Point(5, 5)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(313, 60)
        Me.gb.TabIndex = 3
        Me.gb.TabStop = false
        Me.gb.Text = "Datas"
        '
        'dtpTermo
        '
        Me.dtpTermo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpTermo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.dtpTermo.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.dtpTermo.CustomFormat = "dd-MM-yyyy"
        Me.dtpTermo.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpTermo.ForeColor = System.Drawing.Color.DimGray
        Me.dtpTermo.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Custom]
        Me.dtpTermo.Location = New System.Drawing.Point(187, 23)
        Me.dtpTermo.Name = "dtpTermo"
        Me.dtpTermo.Size = New System.Drawing.Size(91, 21)
        Me.dtpTermo.TabIndex = 0
        '
        'dtpInicio
        '
        Me.dtpInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.dtpInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.dtpInicio.CustomFormat = "dd-MM-yyyy"
        Me.dtpInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpInicio.ForeColor = System.Drawing.Color.DimGray
        Me.dtpInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Custom]
        Me.dtpInicio.Location = New System.Drawing.Point(39, 23)
        Me.dtpInicio.Name = "dtpInicio"
        Me.dtpInicio.Size = New System.Drawing.Size(91, 21)
        Me.dtpInicio.TabIndex = 0
        '
        'lblDe
        '
        Me.lblDe.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.lblDe.Location = New System.Drawing.Point(75, -5)
        Me.lblDe.Margin = New Gizmox.WebGUI.Forms.Padding(30, 0, 0, 0)
        Me.lblDe.Name = "lblDe"
        Me.lblDe.Size = New System.Drawing.Size(26, 10)
        Me.lblDe.TabIndex = 1
        Me.lblDe.Text = "De "
        Me.lblDe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PreImpressao_DataInicio_DataTermo
        '
        Me.Controls.Add(Me.gb)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gb.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub

    Private WithEvents dtpTermo As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents dtpInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents lblDe As Gizmox.WebGUI.Forms.Label
End Class
