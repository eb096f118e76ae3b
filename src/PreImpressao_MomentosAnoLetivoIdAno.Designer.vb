<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_MomentosAnoLetivoIdAno
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'The Web Form Designer requires the following procedure
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gb = New Gizmox.WebGUI.Forms.GroupBox()
        Me.cmbPeriodo = New Gizmox.WebGUI.Forms.ComboBox()
        Me.gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb
        '
        Me.gb.Controls.Add(Me.cmbPeriodo)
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
        '
        'cmbPeriodo
        '
        Me.cmbPeriodo.AllowDrag = False
        Me.cmbPeriodo.CustomTemplate = "TemporarioComboBox"
        Me.cmbPeriodo.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbPeriodo.FormattingEnabled = True
        Me.cmbPeriodo.Location = New System.Drawing.Point(13, 25)
        Me.cmbPeriodo.Name = "cmbPeriodo"
        Me.cmbPeriodo.Size = New System.Drawing.Size(287, 21)
        Me.cmbPeriodo.TabIndex = 0
        '
        'PreImpressao_MomentosAnoLetivoIdAno
        '
        Me.Controls.Add(Me.gb)
        Me.Size = New System.Drawing.Size(328, 75)
        Me.gb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents cmbPeriodo As Gizmox.WebGUI.Forms.ComboBox

End Class
