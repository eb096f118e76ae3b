<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_PeriodoOuGlobal
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    Private WithEvents rbt1Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt2Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt3Periodo As Gizmox.WebGUI.Forms.RadioButton

    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtGlobal As Gizmox.WebGUI.Forms.RadioButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
		Me.rbt1Periodo = New Gizmox.WebGUI.Forms.RadioButton
		Me.rbt2Periodo = New Gizmox.WebGUI.Forms.RadioButton
		Me.rbt3Periodo = New Gizmox.WebGUI.Forms.RadioButton
		Me.gb = New Gizmox.WebGUI.Forms.GroupBox
		Me.rbtGlobal = New Gizmox.WebGUI.Forms.RadioButton
		Me.gb.SuspendLayout()
		Me.SuspendLayout()
		Me.rbt1Periodo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
		Me.rbt1Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
		Me.rbt1Periodo.ForeColor = System.Drawing.Color.Blue
		Me.rbt1Periodo.Location = New System.Drawing.Point(24, 23)
		Me.rbt1Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
		Me.rbt1Periodo.Name = "rbt1Periodo"
		Me.rbt1Periodo.Size = New System.Drawing.Size(65, 24)
		Me.rbt1Periodo.TabIndex = 0
		Me.rbt1Periodo.Tag = "1"
		Me.rbt1Periodo.Text = "1.º"
		Me.rbt2Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
		Me.rbt2Periodo.ForeColor = System.Drawing.Color.Blue
		Me.rbt2Periodo.Location = New System.Drawing.Point(94, 23)
		Me.rbt2Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
		Me.rbt2Periodo.Name = "rbt2Periodo"
		Me.rbt2Periodo.Size = New System.Drawing.Size(65, 24)
		Me.rbt2Periodo.TabIndex = 1
		Me.rbt2Periodo.Tag = "2"
		Me.rbt2Periodo.Text = "2.º"
		Me.rbt3Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
		Me.rbt3Periodo.ForeColor = System.Drawing.Color.Blue
		Me.rbt3Periodo.Location = New System.Drawing.Point(164, 23)
		Me.rbt3Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
		Me.rbt3Periodo.Name = "rbt3Periodo"
		Me.rbt3Periodo.Size = New System.Drawing.Size(65, 24)
		Me.rbt3Periodo.TabIndex = 2
		Me.rbt3Periodo.Tag = "3"
		Me.rbt3Periodo.Text = "3.º"
		Me.gb.Controls.Add(Me.rbtGlobal)
		Me.gb.Controls.Add(Me.rbt1Periodo)
		Me.gb.Controls.Add(Me.rbt2Periodo)
		Me.gb.Controls.Add(Me.rbt3Periodo)
		Me.gb.CustomTemplate = "TemporarioTitulo"
		Me.gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
		Me.gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.gb.ForeColor = System.Drawing.Color.Blue
		Me.gb.Location = New System.Drawing.Point(5, 5)
		Me.gb.Name = "gb"
		Me.gb.Size = New System.Drawing.Size(313, 60)
		Me.gb.TabIndex = 0
		Me.gb.TabStop = False
		Me.gb.Text = "{0}"
		Me.rbtGlobal.CustomTemplate = "TemporarioRadioButtonStyler"
		Me.rbtGlobal.ForeColor = System.Drawing.Color.Blue
		Me.rbtGlobal.Location = New System.Drawing.Point(234, 23)
		Me.rbtGlobal.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
		Me.rbtGlobal.Name = "rbtGlobal"
		Me.rbtGlobal.Size = New System.Drawing.Size(65, 24)
		Me.rbtGlobal.TabIndex = 2
		Me.rbtGlobal.Tag = "3"
		Me.rbtGlobal.Text = "Global"
		Me.Controls.Add(Me.gb)
		Me.Size = New System.Drawing.Size(328, 72)
		Me.gb.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub

End Class
