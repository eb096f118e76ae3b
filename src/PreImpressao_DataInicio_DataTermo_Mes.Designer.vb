<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DataInicio_DataTermo_Mes
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl1 overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbdata = New Gizmox.WebGUI.Forms.GroupBox()
        Me.dtpTermo = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.dtpInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.lblDe = New Gizmox.WebGUI.Forms.Label()
        Me.rbEntreDatas = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbMes = New Gizmox.WebGUI.Forms.RadioButton()
        Me.cmbMes = New Gizmox.WebGUI.Forms.ComboBox()
        Me.gbMes = New Gizmox.WebGUI.Forms.GroupBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.gbdata.SuspendLayout()
        Me.gbMes.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "LegendasFonteECor"
        Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(170, 21)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(23, 23)
        Label1.TabIndex = 5
        Label1.Text = "até"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Label2.CustomTemplate = "LegendasFonteECor"
        Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(10, 21)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(25, 23)
        Label2.TabIndex = 5
        Label2.Text = "De"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gbdata
        '
        Me.gbdata.Controls.Add(Label2)
        Me.gbdata.Controls.Add(Label1)
        Me.gbdata.Controls.Add(Me.dtpTermo)
        Me.gbdata.Controls.Add(Me.dtpInicio)
        Me.gbdata.CustomTemplate = "TemporarioTitulo"
        Me.gbdata.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
        Me.gbdata.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbdata.ForeColor = System.Drawing.Color.Blue
        Me.gbdata.Location = New System.Drawing.Point(5, 77)
        Me.gbdata.Name = "gbdata"
        Me.gbdata.Size = New System.Drawing.Size(313, 60)
        Me.gbdata.TabIndex = 3
        Me.gbdata.TabStop = False
        '
        'dtpTermo
        '
        Me.dtpTermo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpTermo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.[Single]
        Me.dtpTermo.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Monday
        Me.dtpTermo.CustomFormat = "dd-MM-yyyy"
        Me.dtpTermo.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpTermo.ForeColor = System.Drawing.Color.DimGray
        Me.dtpTermo.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Custom]
        Me.dtpTermo.Location = New System.Drawing.Point(197, 23)
        Me.dtpTermo.Name = "dtpTermo"
        Me.dtpTermo.Size = New System.Drawing.Size(91, 21)
        Me.dtpTermo.TabIndex = 0
        '
        'dtpInicio
        '
        Me.dtpInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.[Single]
        Me.dtpInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Monday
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
        Me.lblDe.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDe.Location = New System.Drawing.Point(75, -5)
        Me.lblDe.Margin = New Gizmox.WebGUI.Forms.Padding(30, 0, 0, 0)
        Me.lblDe.Name = "lblDe"
        Me.lblDe.Size = New System.Drawing.Size(26, 10)
        Me.lblDe.TabIndex = 1
        Me.lblDe.Text = "De "
        Me.lblDe.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'rbEntreDatas
        '
        Me.rbEntreDatas.BackColor = System.Drawing.Color.White
        Me.rbEntreDatas.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbEntreDatas.Location = New System.Drawing.Point(16, 76)
        Me.rbEntreDatas.Name = "rbEntreDatas"
        Me.rbEntreDatas.Size = New System.Drawing.Size(112, 17)
        Me.rbEntreDatas.TabIndex = 1
        Me.rbEntreDatas.Text = "Entre datas"
        '
        'rbMes
        '
        Me.rbMes.BackColor = System.Drawing.Color.White
        Me.rbMes.Checked = True
        Me.rbMes.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbMes.Location = New System.Drawing.Point(16, 7)
        Me.rbMes.Name = "rbMes"
        Me.rbMes.Size = New System.Drawing.Size(48, 17)
        Me.rbMes.TabIndex = 0
        Me.rbMes.Text = "Mês"
        '
        'cmbMes
        '
        Me.cmbMes.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbMes.CustomTemplate = "TemporarioComboBox"
        Me.cmbMes.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbMes.DropDownWidth = 350
        Me.cmbMes.ForeColor = System.Drawing.Color.DimGray
        Me.cmbMes.Location = New System.Drawing.Point(28, 24)
        Me.cmbMes.Name = "cmbMes"
        Me.cmbMes.Size = New System.Drawing.Size(260, 21)
        Me.cmbMes.TabIndex = 0
        '
        'gbMes
        '
        Me.gbMes.Controls.Add(Me.cmbMes)
        Me.gbMes.CustomTemplate = "TemporarioTitulo"
        Me.gbMes.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.[Default]
        Me.gbMes.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbMes.ForeColor = System.Drawing.Color.Blue
        Me.gbMes.Location = New System.Drawing.Point(5, 7)
        Me.gbMes.Name = "gbMes"
        Me.gbMes.Size = New System.Drawing.Size(313, 60)
        Me.gbMes.TabIndex = 3
        Me.gbMes.TabStop = False
        '
        'PreImpressao_DataInicio_DataTermo_Mes
        '
        Me.Controls.Add(Me.rbMes)
        Me.Controls.Add(Me.rbEntreDatas)
        Me.Controls.Add(Me.gbMes)
        Me.Controls.Add(Me.gbdata)
        Me.Size = New System.Drawing.Size(328, 146)
        Me.gbdata.ResumeLayout(False)
        Me.gbMes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents dtpTermo As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents dtpInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Private WithEvents gbdata As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents lblDe As Gizmox.WebGUI.Forms.Label
    Friend WithEvents rbEntreDatas As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents rbMes As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents cmbMes As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents gbMes As Gizmox.WebGUI.Forms.GroupBox

End Class
