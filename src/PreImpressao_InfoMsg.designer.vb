Imports InovarMais.Core.Web
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_InfoMsg
    Inherits UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Forms Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Forms Designer
    'It can be modified using the Web Forms Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gb = New Gizmox.WebGUI.Forms.GroupBox()
        Me.lbl = New Gizmox.WebGUI.Forms.Label()
        Me.gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb
        '
        Me.gb.Controls.Add(Me.lbl)
        Me.gb.CustomTemplate = "TemporarioTitulo"
        Me.gb.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb.ForeColor = System.Drawing.Color.Blue
        Me.gb.Location = New System.Drawing.Point(5, 5)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(313, 62)
        Me.gb.TabIndex = 0
        Me.gb.TabStop = False
        Me.gb.Text = "Info"
        '
        'lbl
        '
        Me.lbl.CustomTemplate = "LblAviso"
        Me.lbl.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.lbl.ForeColor = System.Drawing.Color.Maroon
        Me.lbl.Location = New System.Drawing.Point(3, 17)
        Me.lbl.Name = "lbl"
        Me.lbl.Size = New System.Drawing.Size(307, 42)
        Me.lbl.TabIndex = 0
        Me.lbl.Text = "info"
        '
        'PreImpressao_InfoMsg
        '
        Me.Controls.Add(Me.gb)
        Me.DockPadding.Bottom = 8
        Me.DockPadding.Left = 5
        Me.DockPadding.Right = 10
        Me.DockPadding.Top = 5
        Me.Padding = New Gizmox.WebGUI.Forms.Padding(5, 5, 10, 8)
        Me.Size = New System.Drawing.Size(328, 75)
        Me.gb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents lbl As Gizmox.WebGUI.Forms.Label

End Class
