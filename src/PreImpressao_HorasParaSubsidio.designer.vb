<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_HorasParaSubsidio
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the WebGUI Form Designer
    ' It can be modified using the WebGUI Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.nudHoras = New Gizmox.WebGUI.Forms.NumericUpDown()
        Dim gbHoras As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim lblHoras As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        gbHoras.SuspendLayout()
        CType(Me.nudHoras, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'gbHoras
        '
        gbHoras.CustomTemplate = "TemporarioTitulo"
        gbHoras.Controls.Add(lblHoras)
        gbHoras.Controls.Add(Me.nudHoras)
        gbHoras.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gbHoras.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gbHoras.ForeColor = System.Drawing.Color.Blue
        gbHoras.Location = New System.Drawing.Point(5, 5)
        gbHoras.Name = "gbHoras"
        gbHoras.Size = New System.Drawing.Size(313, 60)
        gbHoras.TabIndex = 0
        gbHoras.TabStop = False
        gbHoras.Text = "Mínimo de horas para efeitos de subsídio"
        '
        'nudHoras
        '
        Me.nudHoras.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.EnablePreventFocusChange
        Me.nudHoras.CurrentValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.nudHoras.CurrentValueChanged = False
        Me.nudHoras.DecimalPlaces = 2
        Me.nudHoras.Location = New System.Drawing.Point(100, 23)
        Me.nudHoras.Maximum = New Decimal(New Integer() {24, 0, 0, 0})
        Me.nudHoras.Name = "nudHoras"
        Me.nudHoras.Size = New System.Drawing.Size(55, 20)
        Me.nudHoras.TabIndex = 0
        Me.nudHoras.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Left
        '
        'lblHoras
        '
        lblHoras.CustomTemplate = "TemporarioLegendasLeft"
        lblHoras.Location = New System.Drawing.Point(163, 23)
        lblHoras.Name = "lblHoras"
        lblHoras.Size = New System.Drawing.Size(60, 20)
        lblHoras.TabIndex = 1
        lblHoras.Text = "horas"
        '
        'PreImpressao_HorasParaSubsidio
        '
        Me.Controls.Add(gbHoras)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.Text = "PreImpressao_MesAno"
        gbHoras.ResumeLayout(False)
        CType(Me.nudHoras, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents nudHoras As Gizmox.WebGUI.Forms.NumericUpDown
End Class
