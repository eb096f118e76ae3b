<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_EscolherTurmas
    Inherits Gizmox.WebGUI.Forms.UserControl

    'Gizmox.WebGUI.Forms.UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Gizmox WebGUI Form Designer
    'It can be modified using the Gizmox WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbDados = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ctrSeleccionarTurmas = New EnsinoBasico.SeleccionarTurmas()
        Me.gbDados.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDados
        '
        Me.gbDados.Controls.Add(Me.ctrSeleccionarTurmas)
        Me.gbDados.CustomTemplate = "TemporarioTitulo"
        Me.gbDados.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbDados.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDados.ForeColor = System.Drawing.Color.Blue
        Me.gbDados.Location = New System.Drawing.Point(5, 3)
        Me.gbDados.Name = "gbDados"
        Me.gbDados.Size = New System.Drawing.Size(313, 335)
        Me.gbDados.TabIndex = 0
        Me.gbDados.TabStop = False
        Me.gbDados.Text = "Turmas"
        '
        'ctrSeleccionarTurmas
        '
        Me.ctrSeleccionarTurmas.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.Event
        Me.ctrSeleccionarTurmas.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.ctrSeleccionarTurmas.Location = New System.Drawing.Point(0, 0)
        Me.ctrSeleccionarTurmas.Name = "ctrSeleccionarTurmas"
        Me.ctrSeleccionarTurmas.Size = New System.Drawing.Size(313, 200)
        Me.ctrSeleccionarTurmas.TabIndex = 0
        '
        'PreImpressao_EscolherTurmas
        '
        Me.Controls.Add(Me.gbDados)
        Me.Size = New System.Drawing.Size(323, 343)
        Me.gbDados.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ctrSeleccionarTurmas As EnsinoBasico.SeleccionarTurmas
    Friend WithEvents gbDados As Gizmox.WebGUI.Forms.GroupBox
End Class
