<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_EscolheVariasEscola
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.cbAll = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ListView1 = New Gizmox.WebGUI.Forms.ListView()
        Me.colEscola = New Gizmox.WebGUI.Forms.ColumnHeader()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.cbAll)
        GroupBox2.Controls.Add(Me.ListView1)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(5, 5)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 124)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Escolas"
        '
        'cbAll
        '
        Me.cbAll.AutoSize = True
        Me.cbAll.Location = New System.Drawing.Point(8, 21)
        Me.cbAll.Name = "cbAll"
        Me.cbAll.Size = New System.Drawing.Size(15, 14)
        Me.cbAll.TabIndex = 1
        '
        'ListView1
        '
        Me.ListView1.AutoGenerateColumns = True
        Me.ListView1.CheckBoxes = True
        Me.ListView1.Columns.AddRange(New Gizmox.WebGUI.Forms.ColumnHeader() {Me.colEscola})
        Me.ListView1.CustomTemplate = "LVHeaderStyle"
        Me.ListView1.DataMember = Nothing
        Me.ListView1.ItemsPerPage = 20
        Me.ListView1.Location = New System.Drawing.Point(3, 17)
        Me.ListView1.Name = "ListView1"
        Me.ListView1.ShowItemToolTips = False
        Me.ListView1.Size = New System.Drawing.Size(307, 97)
        Me.ListView1.TabIndex = 0
        '
        'colEscola
        '
        Me.colEscola.Image = Nothing
        Me.colEscola.Text = "Escola"
        Me.colEscola.Width = 260
        '
        'PreImpressao_EscolheVariasEscola
        '
        Me.Controls.Add(GroupBox2)
        Me.Size = New System.Drawing.Size(328, 139)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ListView1 As Gizmox.WebGUI.Forms.ListView
    Friend WithEvents colEscola As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cbAll As Gizmox.WebGUI.Forms.CheckBox
End Class
