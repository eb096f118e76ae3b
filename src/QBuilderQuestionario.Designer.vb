<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QBuilderQuestionario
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
        Me.colCategoria = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.colLegenda = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.colOpcoes = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.colAtiva = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.colApagar = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.lvConfig = New Gizmox.WebGUI.Forms.ListView()
        Me.colObrigatoria = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.colImpressoes = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.btnAddPergunta = New Gizmox.WebGUI.Forms.Button()
        Me.bntPreview = New Gizmox.WebGUI.Forms.Button()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlInfo = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlButtons = New Gizmox.WebGUI.Forms.Panel()
        Me.btnConfig = New Gizmox.WebGUI.Forms.Button()
        Me.btnAddPerguntaInfo = New Gizmox.WebGUI.Forms.Button()
        Me.Panel3 = New Gizmox.WebGUI.Forms.Panel()
        Me.ContextMenu1 = New Gizmox.WebGUI.Forms.ContextMenu()
        Me.miSubirSeccao = New Gizmox.WebGUI.Forms.MenuItem()
        Me.miDescerSeccao = New Gizmox.WebGUI.Forms.MenuItem()
        Me.MenuItem4 = New Gizmox.WebGUI.Forms.MenuItem()
        Me.miSubirLegenda = New Gizmox.WebGUI.Forms.MenuItem()
        Me.miDescerLegenda = New Gizmox.WebGUI.Forms.MenuItem()
        Me.MenuItem3 = New Gizmox.WebGUI.Forms.MenuItem()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.Panel2.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'colCategoria
        '
        Me.colCategoria.Image = Nothing
        Me.colCategoria.Text = "Secção"
        Me.colCategoria.Width = 200
        '
        'colLegenda
        '
        Me.colLegenda.Image = Nothing
        Me.colLegenda.Text = "Pergunta"
        Me.colLegenda.Width = 350
        '
        'colOpcoes
        '
        Me.colOpcoes.Image = Nothing
        Me.colOpcoes.Text = "Opções de resposta"
        Me.colOpcoes.Width = 200
        '
        'colAtiva
        '
        Me.colAtiva.Image = Nothing
        Me.colAtiva.Text = "Ativa"
        Me.colAtiva.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.colAtiva.Width = 38
        '
        'colApagar
        '
        Me.colApagar.Image = Nothing
        Me.colApagar.Text = ""
        Me.colApagar.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.colApagar.Width = 24
        '
        'lvConfig
        '
        Me.lvConfig.AllowDrop = True
        Me.lvConfig.AutoGenerateColumns = True
        Me.lvConfig.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer)))
        Me.lvConfig.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.None
        Me.lvConfig.Columns.AddRange(New Gizmox.WebGUI.Forms.ColumnHeader() {Me.colCategoria, Me.colLegenda, Me.colOpcoes, Me.colAtiva, Me.colObrigatoria, Me.colImpressoes, Me.colApagar})
        Me.lvConfig.CustomTemplate = "NoStyler"
        Me.lvConfig.DataMember = Nothing
        Me.lvConfig.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.lvConfig.FullRowSelect = True
        Me.lvConfig.HeaderStyle = Gizmox.WebGUI.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvConfig.ItemsPerPage = 100
        Me.lvConfig.Location = New System.Drawing.Point(0, 0)
        Me.lvConfig.MultiSelect = False
        Me.lvConfig.Name = "lvConfig"
        Me.lvConfig.SelectOnRightClick = True
        Me.lvConfig.ShowItemToolTips = True
        Me.lvConfig.Size = New System.Drawing.Size(1000, 469)
        Me.lvConfig.TabIndex = 0
        '
        'colObrigatoria
        '
        Me.colObrigatoria.Image = Nothing
        Me.colObrigatoria.Text = "Obrigatória"
        Me.colObrigatoria.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.colObrigatoria.Width = 68
        '
        'colImpressoes
        '
        Me.colImpressoes.Image = Nothing
        Me.colImpressoes.Text = "Impressões"
        Me.colImpressoes.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.colImpressoes.Width = 70
        '
        'btnAddPergunta
        '
        Me.btnAddPergunta.BackColor = System.Drawing.Color.White
        Me.btnAddPergunta.CustomStyle = "F"
        Me.btnAddPergunta.CustomTemplate = "BtSoTexto"
        Me.btnAddPergunta.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btnAddPergunta.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddPergunta.ForeColor = System.Drawing.Color.Blue
        Me.btnAddPergunta.Location = New System.Drawing.Point(0, 4)
        Me.btnAddPergunta.Name = "btnAddPergunta"
        Me.btnAddPergunta.Size = New System.Drawing.Size(125, 23)
        Me.btnAddPergunta.TabIndex = 1
        Me.btnAddPergunta.Text = "Adicionar pergunta"
        '
        'bntPreview
        '
        Me.bntPreview.BackColor = System.Drawing.Color.White
        Me.bntPreview.CustomStyle = "F"
        Me.bntPreview.CustomTemplate = "BtSoTexto"
        Me.bntPreview.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.bntPreview.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.bntPreview.ForeColor = System.Drawing.Color.Blue
        Me.bntPreview.Location = New System.Drawing.Point(290, 4)
        Me.bntPreview.Margin = New Gizmox.WebGUI.Forms.Padding(10, 0, 0, 0)
        Me.bntPreview.Name = "bntPreview"
        Me.bntPreview.Size = New System.Drawing.Size(100, 23)
        Me.bntPreview.TabIndex = 1
        Me.bntPreview.Text = "Pré-visualizar"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.pnlInfo)
        Me.Panel2.Controls.Add(Me.pnlButtons)
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1000, 30)
        Me.Panel2.TabIndex = 3
        '
        'pnlInfo
        '
        Me.pnlInfo.CustomTemplate = "pnlInfo"
        Me.pnlInfo.Location = New System.Drawing.Point(973, 7)
        Me.pnlInfo.Name = "pnlInfo"
        Me.pnlInfo.Size = New System.Drawing.Size(16, 16)
        Me.pnlInfo.TabIndex = 4
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnConfig)
        Me.pnlButtons.Controls.Add(Me.btnAddPergunta)
        Me.pnlButtons.Controls.Add(Me.btnAddPerguntaInfo)
        Me.pnlButtons.Controls.Add(Me.bntPreview)
        Me.pnlButtons.Location = New System.Drawing.Point(5, 0)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(922, 29)
        Me.pnlButtons.TabIndex = 3
        '
        'btnConfig
        '
        Me.btnConfig.BackColor = System.Drawing.Color.White
        Me.btnConfig.CustomStyle = "F"
        Me.btnConfig.CustomTemplate = "BtSoTexto"
        Me.btnConfig.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btnConfig.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConfig.ForeColor = System.Drawing.Color.Blue
        Me.btnConfig.Location = New System.Drawing.Point(806, 4)
        Me.btnConfig.Margin = New Gizmox.WebGUI.Forms.Padding(10, 0, 0, 0)
        Me.btnConfig.Name = "btnConfig"
        Me.btnConfig.Size = New System.Drawing.Size(107, 23)
        Me.btnConfig.TabIndex = 1
        Me.btnConfig.Text = "Configurações"
        '
        'btnAddPerguntaInfo
        '
        Me.btnAddPerguntaInfo.BackColor = System.Drawing.Color.White
        Me.btnAddPerguntaInfo.CustomStyle = "F"
        Me.btnAddPerguntaInfo.CustomTemplate = "BtSoTexto"
        Me.btnAddPerguntaInfo.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btnAddPerguntaInfo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddPerguntaInfo.ForeColor = System.Drawing.Color.Blue
        Me.btnAddPerguntaInfo.Location = New System.Drawing.Point(141, 4)
        Me.btnAddPerguntaInfo.Margin = New Gizmox.WebGUI.Forms.Padding(10, 0, 0, 0)
        Me.btnAddPerguntaInfo.Name = "btnAddPerguntaInfo"
        Me.btnAddPerguntaInfo.Size = New System.Drawing.Size(135, 23)
        Me.btnAddPerguntaInfo.TabIndex = 1
        Me.btnAddPerguntaInfo.Text = "Adicionar informação"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.lvConfig)
        Me.Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 36)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1000, 469)
        Me.Panel3.TabIndex = 4
        '
        'ContextMenu1
        '
        Me.ContextMenu1.MenuItems.AddRange(New Gizmox.WebGUI.Forms.MenuItem() {Me.miSubirSeccao, Me.miDescerSeccao, Me.MenuItem4, Me.miSubirLegenda, Me.miDescerLegenda})
        '
        'miSubirSeccao
        '
        Me.miSubirSeccao.Index = 0
        Me.miSubirSeccao.Text = "Subir secção"
        '
        'miDescerSeccao
        '
        Me.miDescerSeccao.Index = 1
        Me.miDescerSeccao.Text = "Descer secção"
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 2
        Me.MenuItem4.Text = "-"
        '
        'miSubirLegenda
        '
        Me.miSubirLegenda.Index = 3
        Me.miSubirLegenda.Text = "Subir pergunta"
        '
        'miDescerLegenda
        '
        Me.miDescerLegenda.Index = 4
        Me.miDescerLegenda.Text = "Descer pergunta"
        '
        'MenuItem3
        '
        Me.MenuItem3.Index = -1
        '
        'QBuilderQuestionario
        '
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Size = New System.Drawing.Size(1000, 505)
        Me.Text = "GestaoFormularioDeCandidatura"
        Me.Panel2.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents colCategoria As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents colLegenda As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents colOpcoes As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents colAtiva As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents colApagar As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents lvConfig As Gizmox.WebGUI.Forms.ListView
    Friend WithEvents btnAddPergunta As Gizmox.WebGUI.Forms.Button
    Friend WithEvents bntPreview As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel3 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ContextMenu1 As Gizmox.WebGUI.Forms.ContextMenu
    Friend WithEvents miSubirSeccao As Gizmox.WebGUI.Forms.MenuItem
    Friend WithEvents miDescerSeccao As Gizmox.WebGUI.Forms.MenuItem
    Friend WithEvents MenuItem4 As Gizmox.WebGUI.Forms.MenuItem
    Friend WithEvents miSubirLegenda As Gizmox.WebGUI.Forms.MenuItem
    Friend WithEvents MenuItem3 As Gizmox.WebGUI.Forms.MenuItem
    Friend WithEvents miDescerLegenda As Gizmox.WebGUI.Forms.MenuItem
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents colObrigatoria As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents colImpressoes As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents pnlButtons As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btnAddPerguntaInfo As Gizmox.WebGUI.Forms.Button
    Friend WithEvents pnlInfo As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btnConfig As Gizmox.WebGUI.Forms.Button
End Class
