<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QbuilderPerguntaDependentePergunta
    Inherits InovarMais.Core.Web.UserControlBase

    'Form overrides dispose to clean up the component list.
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
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.DGPergunta = New Gizmox.WebGUI.Forms.DataGridView()
        Me.cbxPergunta = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgvPergunta = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.Label7 = New Gizmox.WebGUI.Forms.Label()
        Me.DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        CType(Me.DGPergunta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGPergunta
        '
        Me.DGPergunta.AllowDrag = False
        Me.DGPergunta.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGPergunta.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.cbxPergunta, Me.dgvPergunta})
        Me.DGPergunta.CustomTemplate = "TemporarioNovoStyle"
        Me.DGPergunta.Location = New System.Drawing.Point(9, 43)
        Me.DGPergunta.Name = "DGPergunta"
        Me.DGPergunta.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGPergunta.Size = New System.Drawing.Size(450, 135)
        Me.DGPergunta.TabIndex = 5
        '
        'cbxPergunta
        '
        Me.cbxPergunta.HeaderText = " "
        Me.cbxPergunta.Name = "cbxPergunta"
        Me.cbxPergunta.Width = 25
        '
        'dgvPergunta
        '
        Me.dgvPergunta.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvPergunta.HeaderText = "Pergunta"
        Me.dgvPergunta.Name = "dgvPergunta"
        Me.dgvPergunta.ReadOnly = True
        '
        'Label7
        '
        Me.Label7.CustomTemplate = "TemporarioLegendasLeft"
        Me.Label7.Location = New System.Drawing.Point(9, 8)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(450, 35)
        Me.Label7.TabIndex = 1
        Me.Label7.Text = "Só é possível criar perguntas dependentes das que tiverem como tipo de resposta """ & _
            "Opção única"" ou ""Múltiplas opções"" e que constem da lista abaixo."
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Pergunta"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'QbuilderPerguntaDependentePergunta
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.DGPergunta)
        Me.Controls.Add(Me.Label7)
        Me.CustomTemplate = "PopUpMove"
        Me.Size = New System.Drawing.Size(470, 187)
        CType(Me.DGPergunta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents Label7 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents DGPergunta As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgvPergunta As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cbxPergunta As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
End Class
