<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QbuilderPerguntaDependenteResposta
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
        Me.DGResposta = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgvCkbOpcaoResposta = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.dgvOpcaoResposta = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.Label8 = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DGResposta, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGResposta
        '
        Me.DGResposta.AllowDrag = False
        Me.DGResposta.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGResposta.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgvCkbOpcaoResposta, Me.dgvOpcaoResposta})
        Me.DGResposta.CustomTemplate = "TemporarioNovoStyle"
        Me.DGResposta.Location = New System.Drawing.Point(9, 27)
        Me.DGResposta.Name = "DGResposta"
        Me.DGResposta.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGResposta.Size = New System.Drawing.Size(448, 135)
        Me.DGResposta.TabIndex = 5
        '
        'dgvCkbOpcaoResposta
        '
        Me.dgvCkbOpcaoResposta.HeaderText = " "
        Me.dgvCkbOpcaoResposta.Name = "dgvCkbOpcaoResposta"
        Me.dgvCkbOpcaoResposta.Width = 25
        '
        'dgvOpcaoResposta
        '
        Me.dgvOpcaoResposta.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.dgvOpcaoResposta.HeaderText = "Opções de resposta"
        Me.dgvOpcaoResposta.Name = "dgvOpcaoResposta"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Pergunta"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'Label8
        '
        Me.Label8.CustomTemplate = "TemporarioLegendasLeft"
        Me.Label8.Location = New System.Drawing.Point(9, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(448, 17)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Escolher a opção de resposta que fará ativar a nova pergunta."
        '
        'QbuilderPerguntaDependenteResposta
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.DGResposta)
        Me.Controls.Add(Me.Label8)
        Me.CustomTemplate = "PopUpMove"
        Me.Size = New System.Drawing.Size(470, 171)
        CType(Me.DGResposta, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents DGResposta As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label8 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents dgvCkbOpcaoResposta As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents dgvOpcaoResposta As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
End Class
