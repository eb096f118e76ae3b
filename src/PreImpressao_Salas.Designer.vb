Imports InovarMais.Core.Web.Style

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_Salas
    Inherits InovarMais.Core.Web.UserControlBase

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
        Me.ListaSalas = New Gizmox.WebGUI.Forms.CheckedListBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ListaSalas
        '
        Me.ListaSalas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.ListaSalas.CustomTemplate = "CheckedListBox"
        Me.ListaSalas.ForeColor = System.Drawing.Color.DimGray
        Me.ListaSalas.Location = New System.Drawing.Point(8, 17)
        Me.ListaSalas.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.ListaSalas.Name = "ListaSalas"
        Me.ListaSalas.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiExtended
        Me.ListaSalas.Size = New System.Drawing.Size(296, 196)
        Me.ListaSalas.TabIndex = 0
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.ListaSalas)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(7, 6)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 224)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Sala"
        '
        'PreImpressao_Salas
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 237)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents ListaSalas As Gizmox.WebGUI.Forms.CheckedListBox

End Class
