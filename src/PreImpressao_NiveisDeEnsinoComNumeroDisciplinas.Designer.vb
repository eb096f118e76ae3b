<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_NiveisDeEnsinoComNumeroDisciplinas
    Inherits Gizmox.WebGUI.Forms.UserControl

    'Usercontrol overrides dispose to clean up the component list.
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
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtnomeNivel = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNivel = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgtDisciplinas = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        GroupBox4 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox4.SuspendLayout()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.DG)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(8, 6)
        GroupBox4.Name = "GroupBox4"
        GroupBox4.Size = New System.Drawing.Size(313, 136)
        GroupBox4.TabIndex = 4
        GroupBox4.TabStop = False
        GroupBox4.Text = "Com níveis de ensino"
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtnomeNivel, Me.dgtNivel, Me.dgtDisciplinas})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(13, 17)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(287, 110)
        Me.DG.TabIndex = 5
        '
        'dgtnomeNivel
        '
        Me.dgtnomeNivel.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtnomeNivel.FillWeight = 150!
        Me.dgtnomeNivel.HeaderText = "Nível"
        Me.dgtnomeNivel.Name = "dgtnomeNivel"
        Me.dgtnomeNivel.ReadOnly = True
        Me.dgtnomeNivel.Width = 150
        '
        'dgtNivel
        '
        Me.dgtNivel.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtNivel.FillWeight = 50!
        Me.dgtNivel.HeaderText = "Imprimir"
        Me.dgtNivel.Name = "dgtNivel"
        Me.dgtNivel.Width = 50
        '
        'dgtDisciplinas
        '
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtDisciplinas.DefaultCellStyle = DataGridViewCellStyle3
        Me.dgtDisciplinas.FillWeight = 90!
        Me.dgtDisciplinas.HeaderText = "N.º disciplinas"
        Me.dgtDisciplinas.Name = "dgtDisciplinas"
        Me.dgtDisciplinas.Width = 90
        '
        'PreImpressao_NiveisDeEnsinoComNumeroDisciplinas
        '
        Me.Controls.Add(GroupBox4)
        Me.Size = New System.Drawing.Size(328, 152)
        GroupBox4.ResumeLayout(False)
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNivel As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgtDisciplinas As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtnomeNivel As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn

End Class
