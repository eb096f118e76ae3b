<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_DisciplinasDocenteAEC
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
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox
        Me.ListaDisciplinas = New Gizmox.WebGUI.Forms.CheckedListBox
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.chkTodos)
        GroupBox1.Controls.Add(Me.ListaDisciplinas)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(5, 5)
        GroupBox1.Name = "GroupBox2"
        GroupBox1.Size = New System.Drawing.Size(318, 227)
        GroupBox1.TabIndex = 3
        GroupBox1.TabStop = False
        GroupBox1.Text = "Disciplinas"
        '
        'chkTodos
        '
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.Location = New System.Drawing.Point(8, 18)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Padding = New Gizmox.WebGUI.Forms.Padding(8, 0, 0, 0)
        Me.chkTodos.Size = New System.Drawing.Size(300, 24)
        Me.chkTodos.TabIndex = 1
        Me.chkTodos.Text = "Selecionar todas"
        '
        'ListaDisciplinas
        '
        Me.ListaDisciplinas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor((System.Drawing.Color.White))
        Me.ListaDisciplinas.CustomTemplate = "CheckedListBox"
        Me.ListaDisciplinas.ForeColor = System.Drawing.Color.DimGray
        Me.ListaDisciplinas.Location = New System.Drawing.Point(8, 45)
        Me.ListaDisciplinas.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.ListaDisciplinas.Name = "ListaDisciplinas"
        Me.ListaDisciplinas.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiExtended
        Me.ListaDisciplinas.Size = New System.Drawing.Size(300, 180)
        Me.ListaDisciplinas.TabIndex = 0
        '
        'PreImpressao_DisciplinasDocenteAEC
        '
        Me.Controls.Add(GroupBox1)
        Me.DockPadding.All = 5
        Me.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.Size = New System.Drawing.Size(328, 240)
        GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ListaDisciplinas As Gizmox.WebGUI.Forms.CheckedListBox
    Private WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox

End Class
