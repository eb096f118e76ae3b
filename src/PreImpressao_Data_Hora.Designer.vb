<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class PreImpressao_Data_Hora
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.MTb_Hora = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.dtpData = New Gizmox.WebGUI.Forms.DateTimePicker()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.MTb_Hora)
        GroupBox2.Controls.Add(Me.dtpData)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Dia / inicio do último tempo do horário da manhã"
        '
        'MTb_Hora
        '
        Me.MTb_Hora.Size = New System.Drawing.Size(37, 20)
        Me.MTb_Hora.BackColor = System.Drawing.Color.White
        Me.MTb_Hora.CustomStyle = "Masked"
        Me.MTb_Hora.CustomTemplate = "MaskedTextBoxHora"
        Me.MTb_Hora.Location = New System.Drawing.Point(207, 24)
        Me.MTb_Hora.Name = "MTb_Hora"
        Me.MTb_Hora.TabIndex = 1
        '
        'dtpData
        '
        Me.dtpData.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.dtpData.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.dtpData.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.dtpData.CustomFormat = "dd-MM-yyyy"
        Me.dtpData.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpData.ForeColor = System.Drawing.Color.DimGray
        Me.dtpData.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.dtpData.Location = New System.Drawing.Point(54, 24)
        Me.dtpData.Name = "dtpData"
        Me.dtpData.Size = New System.Drawing.Size(91, 21)
        Me.dtpData.TabIndex = 0
        '
        'PreImpressao_Data_Hora
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 72)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents dtpData As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents MTb_Hora As Gizmox.WebGUI.Forms.MaskedTextBox

End Class
