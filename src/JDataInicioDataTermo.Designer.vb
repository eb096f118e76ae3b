<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JDataInicioDataTermo
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.lblDe = New Gizmox.WebGUI.Forms.Label()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataTermo = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.FlowLayoutPanel1 = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.FlowLayoutPanel2 = New Gizmox.WebGUI.Forms.FlowLayoutPanel()
        Me.lblCmb = New Gizmox.WebGUI.Forms.Label()
        Me.cmb = New Gizmox.WebGUI.Forms.ComboBox()
        Me.rbtExcel = New Gizmox.WebGUI.Forms.RadioButton()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label
        Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.FlowLayoutPanel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(197, 0)
        Label2.Margin = New Gizmox.WebGUI.Forms.Padding(45, 0, 0, 0)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(27, 19)
        Label2.TabIndex = 1
        Label2.Text = "Até "
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(316, 119)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'lblDe
        '
        Me.lblDe.CustomTemplate = "TemporarioLegendas"
        Me.lblDe.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDe.ForeColor = System.Drawing.Color.Blue
        Me.lblDe.Location = New System.Drawing.Point(30, 0)
        Me.lblDe.Margin = New Gizmox.WebGUI.Forms.Padding(30, 0, 0, 0)
        Me.lblDe.Name = "lblDe"
        Me.lblDe.Size = New System.Drawing.Size(26, 19)
        Me.lblDe.TabIndex = 1
        Me.lblDe.Text = "De "
        Me.lblDe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(61, 0)
        Me.DTPDataInicio.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(91, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataTermo
        '
        Me.DTPDataTermo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataTermo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataTermo.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataTermo.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataTermo.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataTermo.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataTermo.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataTermo.Location = New System.Drawing.Point(229, 0)
        Me.DTPDataTermo.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.DTPDataTermo.Name = "DTPDataTermo"
        Me.DTPDataTermo.Size = New System.Drawing.Size(91, 21)
        Me.DTPDataTermo.TabIndex = 3
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Clear
        Me.FlowLayoutPanel1.Controls.Add(Me.lblDe)
        Me.FlowLayoutPanel1.Controls.Add(Me.DTPDataInicio)
        Me.FlowLayoutPanel1.Controls.Add(Label2)
        Me.FlowLayoutPanel1.Controls.Add(Me.DTPDataTermo)
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(21, 20)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(326, 25)
        Me.FlowLayoutPanel1.TabIndex = 4
        Me.FlowLayoutPanel1.WrapContents = False
        '
        'FlowLayoutPanel2
        '
        Me.FlowLayoutPanel2.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Clear
        Me.FlowLayoutPanel2.Controls.Add(Me.lblCmb)
        Me.FlowLayoutPanel2.Controls.Add(Me.cmb)
        Me.FlowLayoutPanel2.Controls.Add(Me.Label1)
        Me.FlowLayoutPanel2.Controls.Add(Me.rbtExcel)
        Me.FlowLayoutPanel2.Location = New System.Drawing.Point(21, 53)
        Me.FlowLayoutPanel2.Name = "FlowLayoutPanel2"
        Me.FlowLayoutPanel2.Size = New System.Drawing.Size(326, 55)
        Me.FlowLayoutPanel2.TabIndex = 5
        Me.FlowLayoutPanel2.Visible = False
        Me.FlowLayoutPanel2.WrapContents = False
        '
        'lblCmb
        '
        Me.lblCmb.CustomTemplate = "TemporarioLegendas"
        Me.lblCmb.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCmb.ForeColor = System.Drawing.Color.Blue
        Me.lblCmb.Location = New System.Drawing.Point(0, 0)
        Me.lblCmb.Name = "lblCmb"
        Me.lblCmb.Size = New System.Drawing.Size(57, 19)
        Me.lblCmb.TabIndex = 1
        Me.lblCmb.Text = "Disciplina"
        Me.lblCmb.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblCmb.Visible = False
        '
        'cmb
        '
        Me.cmb.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmb.CustomTemplate = "TemporarioComboBox"
        Me.cmb.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmb.ForeColor = System.Drawing.Color.DimGray
        Me.cmb.Location = New System.Drawing.Point(62, 0)
        Me.cmb.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.cmb.Name = "cmb"
        Me.cmb.Size = New System.Drawing.Size(258, 21)
        Me.cmb.TabIndex = 0
        Me.cmb.Visible = False
        '
        'rbtExcel
        '
        Me.rbtExcel.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtExcel.ForeColor = System.Drawing.Color.Blue
        Me.rbtExcel.Location = New System.Drawing.Point(65, 26)
        Me.rbtExcel.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtExcel.Name = "rbtExcel"
        Me.rbtExcel.Size = New System.Drawing.Size(67, 24)
        Me.rbtExcel.TabIndex = 2
        Me.rbtExcel.Tag = "2"
        Me.rbtExcel.Text = "Excel"
        Me.rbtExcel.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.None
        Me.Label1.Location = New System.Drawing.Point(0, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 22)
        Me.Label1.TabIndex = 0
        Me.Label1.Visible = False
        '
        'JDataInicioDataTermo
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.FlowLayoutPanel2)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(359, 153)
        Me.Text = "DATAS"
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.FlowLayoutPanel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents DTPDataTermo As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents FlowLayoutPanel1 As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents FlowLayoutPanel2 As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Private WithEvents lblCmb As Gizmox.WebGUI.Forms.Label
    Private WithEvents cmb As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents lblDe As Gizmox.WebGUI.Forms.Label
    Private WithEvents rbtExcel As Gizmox.WebGUI.Forms.RadioButton
End Class
