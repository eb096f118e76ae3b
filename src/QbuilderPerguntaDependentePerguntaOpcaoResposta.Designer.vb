<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QbuilderPerguntaDependentePerguntaOpcaoResposta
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
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btnAdicionaOpcao = New Gizmox.WebGUI.Forms.Button()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.txtPergunta = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.cbxSeccao = New Gizmox.WebGUI.Forms.ComboBox()
        Me.txtAdicionaOpcao = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.dgvOpcoes = New Gizmox.WebGUI.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.colApagar = New Gizmox.WebGUI.Forms.DataGridViewImageColumn()
        Me.DataGridViewTextBoxColumn2 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.pnlSeccao = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlPergunta = New Gizmox.WebGUI.Forms.Panel()
        Me.cbImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.cbRespostaObrigatoria = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cbxTipoDeReposta = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.pnlOpcoes = New Gizmox.WebGUI.Forms.Panel()
        CType(Me.dgvOpcoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSeccao.SuspendLayout()
        Me.pnlPergunta.SuspendLayout()
        Me.pnlOpcoes.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnAdicionaOpcao
        '
        Me.btnAdicionaOpcao.BackColor = System.Drawing.Color.White
        Me.btnAdicionaOpcao.CustomTemplate = "BtAdicionar_Style"
        Me.btnAdicionaOpcao.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAdicionaOpcao.ForeColor = System.Drawing.Color.Blue
        Me.btnAdicionaOpcao.Location = New System.Drawing.Point(427, 1)
        Me.btnAdicionaOpcao.Name = "btnAdicionaOpcao"
        Me.btnAdicionaOpcao.Size = New System.Drawing.Size(20, 20)
        Me.btnAdicionaOpcao.TabIndex = 0
        Me.btnAdicionaOpcao.Text = "+"
        Me.ToolTip1.SetToolTip(Me.btnAdicionaOpcao, "Gravar")
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.Location = New System.Drawing.Point(36, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Pergunta"
        '
        'txtPergunta
        '
        Me.txtPergunta.AllowDrag = False
        Me.txtPergunta.Location = New System.Drawing.Point(91, 3)
        Me.txtPergunta.Multiline = True
        Me.txtPergunta.Name = "txtPergunta"
        Me.txtPergunta.Size = New System.Drawing.Size(356, 67)
        Me.txtPergunta.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "TemporarioLegendas"
        Me.Label4.Location = New System.Drawing.Point(5, 7)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 5
        Me.Label4.Text = "Secção"
        '
        'cbxSeccao
        '
        Me.cbxSeccao.AllowDrag = False
        Me.cbxSeccao.CustomTemplate = "TemporarioCombobox"
        Me.cbxSeccao.FormattingEnabled = True
        Me.cbxSeccao.Location = New System.Drawing.Point(49, 4)
        Me.cbxSeccao.Name = "cbxSeccao"
        Me.cbxSeccao.Size = New System.Drawing.Size(355, 21)
        Me.cbxSeccao.TabIndex = 6
        '
        'txtAdicionaOpcao
        '
        Me.txtAdicionaOpcao.AllowDrag = False
        Me.txtAdicionaOpcao.Location = New System.Drawing.Point(89, 1)
        Me.txtAdicionaOpcao.Name = "txtAdicionaOpcao"
        Me.txtAdicionaOpcao.Size = New System.Drawing.Size(335, 20)
        Me.txtAdicionaOpcao.TabIndex = 4
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "TemporarioLegendas"
        Me.Label3.Location = New System.Drawing.Point(-1, 4)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(87, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Adicionar opção:"
        '
        'dgvOpcoes
        '
        Me.dgvOpcoes.AllowDrag = False
        Me.dgvOpcoes.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvOpcoes.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.colApagar, Me.DataGridViewTextBoxColumn2})
        Me.dgvOpcoes.CustomTemplate = "TemporarioNovoStyle"
        Me.dgvOpcoes.Location = New System.Drawing.Point(2, 24)
        Me.dgvOpcoes.Name = "dgvOpcoes"
        Me.dgvOpcoes.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgvOpcoes.Size = New System.Drawing.Size(445, 171)
        Me.dgvOpcoes.TabIndex = 5
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn1.HeaderText = "Opção"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'colApagar
        '
        Me.colApagar.HeaderText = " "
        Me.colApagar.Name = "colApagar"
        Me.colApagar.Width = 30
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = " "
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 20
        '
        'pnlSeccao
        '
        Me.pnlSeccao.Controls.Add(Me.cbxSeccao)
        Me.pnlSeccao.Controls.Add(Me.Label4)
        Me.pnlSeccao.Location = New System.Drawing.Point(52, 8)
        Me.pnlSeccao.Name = "pnlSeccao"
        Me.pnlSeccao.Size = New System.Drawing.Size(412, 28)
        Me.pnlSeccao.TabIndex = 9
        '
        'pnlPergunta
        '
        Me.pnlPergunta.Controls.Add(Me.cbImpressao)
        Me.pnlPergunta.Controls.Add(Me.Label2)
        Me.pnlPergunta.Controls.Add(Me.txtPergunta)
        Me.pnlPergunta.Controls.Add(Me.cbRespostaObrigatoria)
        Me.pnlPergunta.Controls.Add(Me.Label1)
        Me.pnlPergunta.Controls.Add(Me.cbxTipoDeReposta)
        Me.pnlPergunta.Controls.Add(Me.Label5)
        Me.pnlPergunta.Location = New System.Drawing.Point(9, 40)
        Me.pnlPergunta.Name = "pnlPergunta"
        Me.pnlPergunta.Size = New System.Drawing.Size(455, 127)
        Me.pnlPergunta.TabIndex = 9
        '
        'cbImpressao
        '
        Me.cbImpressao.AutoSize = True
        Me.cbImpressao.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cbImpressao.CustomTemplate = "TemporarioCheckbox"
        Me.cbImpressao.Location = New System.Drawing.Point(316, 99)
        Me.cbImpressao.Name = "cbImpressao"
        Me.cbImpressao.Size = New System.Drawing.Size(131, 17)
        Me.cbImpressao.TabIndex = 9
        Me.cbImpressao.Text = "Visível nas impressões"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "TemporarioLegendas"
        Me.Label2.Location = New System.Drawing.Point(26, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(61, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Obrigatória"
        '
        'cbRespostaObrigatoria
        '
        Me.cbRespostaObrigatoria.AutoSize = True
        Me.cbRespostaObrigatoria.CustomTemplate = "TemporarioCheckbox"
        Me.cbRespostaObrigatoria.Location = New System.Drawing.Point(91, 103)
        Me.cbRespostaObrigatoria.Name = "cbRespostaObrigatoria"
        Me.cbRespostaObrigatoria.Size = New System.Drawing.Size(29, 17)
        Me.cbRespostaObrigatoria.TabIndex = 9
        Me.cbRespostaObrigatoria.Text = " "
        '
        'cbxTipoDeReposta
        '
        Me.cbxTipoDeReposta.AllowDrag = False
        Me.cbxTipoDeReposta.CustomTemplate = "TemporarioCombobox"
        Me.cbxTipoDeReposta.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxTipoDeReposta.FormattingEnabled = True
        Me.cbxTipoDeReposta.Location = New System.Drawing.Point(91, 75)
        Me.cbxTipoDeReposta.Name = "cbxTipoDeReposta"
        Me.cbxTipoDeReposta.Size = New System.Drawing.Size(356, 21)
        Me.cbxTipoDeReposta.TabIndex = 8
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.CustomTemplate = "TemporarioLegendas"
        Me.Label5.Location = New System.Drawing.Point(1, 78)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(87, 13)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Tipo de resposta"
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn3.HeaderText = "Pergunta"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        '
        'pnlOpcoes
        '
        Me.pnlOpcoes.Controls.Add(Me.dgvOpcoes)
        Me.pnlOpcoes.Controls.Add(Me.btnAdicionaOpcao)
        Me.pnlOpcoes.Controls.Add(Me.Label3)
        Me.pnlOpcoes.Controls.Add(Me.txtAdicionaOpcao)
        Me.pnlOpcoes.Location = New System.Drawing.Point(9, 176)
        Me.pnlOpcoes.Name = "pnlOpcoes"
        Me.pnlOpcoes.Size = New System.Drawing.Size(455, 197)
        Me.pnlOpcoes.TabIndex = 10
        '
        'QbuilderPerguntaDependentePerguntaOpcaoResposta
        '
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.pnlOpcoes)
        Me.Controls.Add(Me.pnlSeccao)
        Me.Controls.Add(Me.pnlPergunta)
        Me.CustomTemplate = "PopUpMove"
        Me.Size = New System.Drawing.Size(470, 380)
        CType(Me.dgvOpcoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSeccao.ResumeLayout(False)
        Me.pnlPergunta.ResumeLayout(False)
        Me.pnlOpcoes.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtPergunta As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cbxSeccao As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents txtAdicionaOpcao As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents dgvOpcoes As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents cbxTipoDeReposta As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents DataGridViewTextBoxColumn1 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cbRespostaObrigatoria As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents colApagar As Gizmox.WebGUI.Forms.DataGridViewImageColumn
    Friend WithEvents pnlPergunta As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlSeccao As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents cbImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents btnAdicionaOpcao As Gizmox.WebGUI.Forms.Button
    Friend WithEvents pnlOpcoes As Gizmox.WebGUI.Forms.Panel
End Class
