<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JListaRenovacoes
    Inherits InovarMais.Core.Web.FormBase

    'Inicio da form substitui o dispose para limpar a List.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido por Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtRegisto = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtFile = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtRegisto, Me.dgtFile})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.DG.Location = New System.Drawing.Point(0, 0)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(358, 197)
        Me.DG.TabIndex = 0
        '
        'dgtRegisto
        '
        Me.dgtRegisto.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgtRegisto.HeaderText = "Registo"
        Me.dgtRegisto.Name = "dgtRegisto"
        '
        'dgtFile
        '
        Me.dgtFile.HeaderText = "Ficheiro"
        Me.dgtFile.Name = "dgtFile"
        Me.dgtFile.Width = 50
        '
        'JListaRenovacoes
        '
        Me.Controls.Add(Me.DG)
        Me.CustomTemplate = "PopUpMove "
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(358, 197)
        Me.Text = "Submissões"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtRegisto As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtFile As Gizmox.WebGUI.Forms.DataGridViewImageColumn
End Class
