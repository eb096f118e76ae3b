<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolheQuestionarioETurmas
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
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.cbxQuestionarios = New Gizmox.WebGUI.Forms.ComboBox()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ctrSeleccionarTurmas = New SeleccionarTurmas()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(248, 425)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 5
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'cbxQuestionarios
        '
        Me.cbxQuestionarios.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.cbxQuestionarios.CustomTemplate = "TemporarioComboBox"
        Me.cbxQuestionarios.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxQuestionarios.FormattingEnabled = True
        Me.cbxQuestionarios.Location = New System.Drawing.Point(8, 17)
        Me.cbxQuestionarios.Name = "cbxQuestionarios"
        Me.cbxQuestionarios.Size = New System.Drawing.Size(247, 21)
        Me.cbxQuestionarios.TabIndex = 10
        '
        'GroupBox1
        '
        Me.GroupBox1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.GroupBox1.Controls.Add(Me.cbxQuestionarios)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(15, 9)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(258, 52)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Selecione o questionário"
        '
        'ctrSeleccionarTurmas
        '
        Me.ctrSeleccionarTurmas.Location = New System.Drawing.Point(15, 64)
        Me.ctrSeleccionarTurmas.Name = "ctrSeleccionarTurmas"
        Me.ctrSeleccionarTurmas.Size = New System.Drawing.Size(258, 355)
        Me.ctrSeleccionarTurmas.TabIndex = 12
        '
        'JEscolheQuestionarioETurmas
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ctrSeleccionarTurmas)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(282, 456)
        Me.Text = "OPÇÃO DE IMPRESSÃO"
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents cbxQuestionarios As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents ctrSeleccionarTurmas As SeleccionarTurmas
End Class
