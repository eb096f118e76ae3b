<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_ComboGenerica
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
        Me.gbDados = New Gizmox.WebGUI.Forms.GroupBox()
        Me.cmbDados = New Gizmox.WebGUI.Forms.ComboBox()
        Me.gbDados.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbDados
        '
        Me.gbDados.Controls.Add(Me.cmbDados)
        Me.gbDados.CustomTemplate = "TemporarioTitulo"
        Me.gbDados.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbDados.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDados.ForeColor = System.Drawing.Color.Blue
        Me.gbDados.Location = New System.Drawing.Point(5, 5)
        Me.gbDados.Name = "gbDados"
        Me.gbDados.Size = New System.Drawing.Size(313, 60)
        Me.gbDados.TabIndex = 3
        Me.gbDados.TabStop = False
        Me.gbDados.Text = "TITULO"
        '
        'cmbDados
        '
        Me.cmbDados.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDados.CustomTemplate = "TemporarioComboBox"
        Me.cmbDados.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDados.DropDownWidth = 350
        Me.cmbDados.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDados.Location = New System.Drawing.Point(28, 24)
        Me.cmbDados.Name = "cmbDados"
        Me.cmbDados.Size = New System.Drawing.Size(260, 21)
        Me.cmbDados.TabIndex = 0
        '
        'PreImpressao_ComboGenerica
        '
        Me.Controls.Add(Me.gbDados)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gbDados.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents cmbDados As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents gbDados As Gizmox.WebGUI.Forms.GroupBox

End Class
