<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_GruposDisciplinas
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the WebGUI Form Designer
    ' It can be modified using the WebGUI Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnApagar = New Gizmox.WebGUI.Forms.Button()
        Me.lbDisciplinasDoGrupo = New Gizmox.WebGUI.Forms.ListBox()
        Me.btnAdicionar = New Gizmox.WebGUI.Forms.Button()
        Me.txtNovoGrupo = New Gizmox.WebGUI.Forms.TextBox()
        Me.cbxGrupo = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Dim gb1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        gb1.SuspendLayout()
        Me.SuspendLayout()
        '
        'gb1
        '
        gb1.CustomTemplate = "TemporarioTitulo"
        gb1.Controls.Add(Me.btnApagar)
        gb1.Controls.Add(Me.lbDisciplinasDoGrupo)
        gb1.Controls.Add(Me.btnAdicionar)
        gb1.Controls.Add(Me.txtNovoGrupo)
        gb1.Controls.Add(Me.cbxGrupo)
        gb1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        gb1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        gb1.ForeColor = System.Drawing.Color.Blue
        gb1.Location = New System.Drawing.Point(5, 5)
        gb1.Name = "GroupBox1"
        gb1.Size = New System.Drawing.Size(313, 274)
        gb1.TabIndex = 2
        gb1.TabStop = False
        gb1.Text = "Grupos disciplina"
        '
        'btnApagar
        '
        Me.btnApagar.BackColor = System.Drawing.Color.White
        Me.btnApagar.CustomTemplate = "BtApagar_Style"
        Me.btnApagar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApagar.ForeColor = System.Drawing.Color.Blue
        Me.btnApagar.Location = New System.Drawing.Point(286, 17)
        Me.btnApagar.Name = "btnApagar"
        Me.btnApagar.Size = New System.Drawing.Size(20, 20)
        Me.btnApagar.TabIndex = 2
        Me.btnApagar.Text = "X"
        Me.ToolTip1.SetToolTip(Me.btnApagar, "Apagar grupo")
        '
        'lbDisciplinasDoGrupo
        '
        Me.lbDisciplinasDoGrupo.CheckBoxes = True
        Me.lbDisciplinasDoGrupo.CustomTemplate = "TemporarioListBox"
        Me.lbDisciplinasDoGrupo.Location = New System.Drawing.Point(4, 71)
        Me.lbDisciplinasDoGrupo.Name = "lbDisciplinasDoGrupo"
        Me.lbDisciplinasDoGrupo.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiSimple
        Me.lbDisciplinasDoGrupo.Size = New System.Drawing.Size(303, 186)
        Me.lbDisciplinasDoGrupo.TabIndex = 3
        '
        'btnAdicionar
        '
        Me.btnAdicionar.BackColor = System.Drawing.Color.White
        Me.btnAdicionar.CustomTemplate = "BtAdicionar_Style"
        Me.btnAdicionar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdicionar.ForeColor = System.Drawing.Color.Blue
        Me.btnAdicionar.Location = New System.Drawing.Point(286, 43)
        Me.btnAdicionar.Name = "btnAdicionar"
        Me.btnAdicionar.Size = New System.Drawing.Size(20, 20)
        Me.btnAdicionar.TabIndex = 2
        Me.btnAdicionar.Text = "+"
        Me.ToolTip1.SetToolTip(Me.btnAdicionar, "Criar grupo")
        Me.btnAdicionar.Visible = False
        '
        'txtNovoGrupo
        '
        Me.txtNovoGrupo.AllowDrag = False
        Me.txtNovoGrupo.Location = New System.Drawing.Point(4, 43)
        Me.txtNovoGrupo.Name = "txtNovoGrupo"
        Me.txtNovoGrupo.Size = New System.Drawing.Size(272, 20)
        Me.txtNovoGrupo.TabIndex = 1
        Me.txtNovoGrupo.Visible = False
        '
        'cbxGrupo
        '
        Me.cbxGrupo.AllowDrag = False
        Me.cbxGrupo.CustomTemplate = "TemporarioComboBox"
        Me.cbxGrupo.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxGrupo.FormattingEnabled = True
        Me.cbxGrupo.Location = New System.Drawing.Point(3, 17)
        Me.cbxGrupo.Name = "cbxGrupo"
        Me.cbxGrupo.Size = New System.Drawing.Size(273, 21)
        Me.cbxGrupo.TabIndex = 0
        '
        'PreImpressao_GruposDisciplinas
        '
        Me.Controls.Add(gb1)
        Me.Size = New System.Drawing.Size(324, 289)
        gb1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnAdicionar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents txtNovoGrupo As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents cbxGrupo As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents lbDisciplinasDoGrupo As Gizmox.WebGUI.Forms.ListBox
    Friend WithEvents btnApagar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip

End Class
