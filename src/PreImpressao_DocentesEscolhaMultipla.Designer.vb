<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DocentesEscolhaMultipla
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox.WebGUI.Forms Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Gizmox.WebGUI.Forms Designer
    'It can be modified using the Gizmox.WebGUI.Forms Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox
        Me.ListaDocentes = New Gizmox.WebGUI.Forms.CheckedListBox
        Dim GroupBox2 As New Gizmox.WebGUI.Forms.GroupBox
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.chkTodos)
        GroupBox2.Controls.Add(Me.ListaDocentes)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(318, 227)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Docentes"
        '
        'chkTodos
        '
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.Location = New System.Drawing.Point(8, 18)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Padding = New Gizmox.WebGUI.Forms.Padding(8, 0, 0, 0)
        Me.chkTodos.Size = New System.Drawing.Size(300, 24)
        Me.chkTodos.TabIndex = 1
        Me.chkTodos.Text = "Selecionar todos"
        '
        'ListaDocentes
        '
        Me.ListaDocentes.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.ListaDocentes.CustomTemplate = "CheckedListBox"
        Me.ListaDocentes.ForeColor = System.Drawing.Color.DimGray
        Me.ListaDocentes.Location = New System.Drawing.Point(8, 45)
        Me.ListaDocentes.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.ListaDocentes.Name = "ListaDocentes"
        Me.ListaDocentes.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiExtended
        Me.ListaDocentes.Size = New System.Drawing.Size(300, 180)
        Me.ListaDocentes.TabIndex = 0
        '
        'PreImpressao_DocentesEscolhaMultipla
        '
        Me.Controls.Add(GroupBox2)
        Me.DockPadding.All = 5
        Me.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(328, 240)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ListaDocentes As Gizmox.WebGUI.Forms.CheckedListBox
    Private WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox

End Class
