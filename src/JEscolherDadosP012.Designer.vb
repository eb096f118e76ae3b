<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP012
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.cmbNomeMes = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkHorasFCTSumariosNormais = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssiduidadeFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbFaltasRecuperadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNumHoras = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkRecupPelaDataFalta = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkRecupPelaDataMedida = New Gizmox.WebGUI.Forms.CheckBox()
        Me.pnlTipoRecuperacao = New Gizmox.WebGUI.Forms.Panel()
        Me.DGAlunos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNumeroProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtImprimir = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.chkSelecionarAlunos = New Gizmox.WebGUI.Forms.CheckBox()
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.pnlTipoRecuperacao.SuspendLayout()
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(21, 19)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(39, 18)
        Label1.TabIndex = 3
        Label1.Text = "Mês"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(224, 295)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'cmbNomeMes
        '
        Me.cmbNomeMes.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbNomeMes.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbNomeMes.CustomTemplate = "TemporarioComboBox"
        Me.cmbNomeMes.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbNomeMes.ForeColor = System.Drawing.Color.DimGray
        Me.cmbNomeMes.Location = New System.Drawing.Point(65, 16)
        Me.cmbNomeMes.MaxDropDownItems = 12
        Me.cmbNomeMes.Name = "cmbNomeMes"
        Me.cmbNomeMes.Size = New System.Drawing.Size(139, 21)
        Me.cmbNomeMes.TabIndex = 4
        '
        'chkHorasFCTSumariosNormais
        '
        Me.chkHorasFCTSumariosNormais.CustomTemplate = "TemporarioCheckBox"
        Me.chkHorasFCTSumariosNormais.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHorasFCTSumariosNormais.ForeColor = System.Drawing.Color.Blue
        Me.chkHorasFCTSumariosNormais.Location = New System.Drawing.Point(41, 236)
        Me.chkHorasFCTSumariosNormais.Name = "chkHorasFCTSumariosNormais"
        Me.chkHorasFCTSumariosNormais.Size = New System.Drawing.Size(230, 24)
        Me.chkHorasFCTSumariosNormais.TabIndex = 3
        Me.chkHorasFCTSumariosNormais.Text = "Incluir sumários (normais) de FCT"
        Me.ToolTip1.SetToolTip(Me.chkHorasFCTSumariosNormais, "Contabilizar os sumários de FCT escritos em 'Área Docente » Sumários'")
        '
        'chkAssiduidadeFCT
        '
        Me.chkAssiduidadeFCT.Checked = True
        Me.chkAssiduidadeFCT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkAssiduidadeFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssiduidadeFCT.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAssiduidadeFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkAssiduidadeFCT.Location = New System.Drawing.Point(41, 262)
        Me.chkAssiduidadeFCT.Name = "chkAssiduidadeFCT"
        Me.chkAssiduidadeFCT.Size = New System.Drawing.Size(215, 24)
        Me.chkAssiduidadeFCT.TabIndex = 3
        Me.chkAssiduidadeFCT.Text = "Incluir horas de assiduidade de FCT"
        Me.ToolTip1.SetToolTip(Me.chkAssiduidadeFCT, "Contabilizar as horas registadas no menu de assiduidade de FCT")
        '
        'CkbFaltasRecuperadas
        '
        Me.CkbFaltasRecuperadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbFaltasRecuperadas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbFaltasRecuperadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbFaltasRecuperadas.Location = New System.Drawing.Point(41, 47)
        Me.CkbFaltasRecuperadas.Name = "CkbFaltasRecuperadas"
        Me.CkbFaltasRecuperadas.Size = New System.Drawing.Size(170, 24)
        Me.CkbFaltasRecuperadas.TabIndex = 3
        Me.CkbFaltasRecuperadas.Text = "Incluir faltas recuperadas"
        '
        'chkNumHoras
        '
        Me.chkNumHoras.Checked = True
        Me.chkNumHoras.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkNumHoras.CustomTemplate = "TemporarioCheckBox"
        Me.chkNumHoras.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNumHoras.ForeColor = System.Drawing.Color.Blue
        Me.chkNumHoras.Location = New System.Drawing.Point(41, 130)
        Me.chkNumHoras.Name = "chkNumHoras"
        Me.chkNumHoras.Size = New System.Drawing.Size(170, 24)
        Me.chkNumHoras.TabIndex = 3
        Me.chkNumHoras.Text = "Validar nº mínimo de horas"
        '
        'chkTodasTurmas
        '
        Me.chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasTurmas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasTurmas.Location = New System.Drawing.Point(41, 154)
        Me.chkTodasTurmas.Name = "chkTodasTurmas"
        Me.chkTodasTurmas.Size = New System.Drawing.Size(170, 24)
        Me.chkTodasTurmas.TabIndex = 3
        Me.chkTodasTurmas.Text = "Imprimir todas as turmas"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(41, 212)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(170, 24)
        Me.chkExcel.TabIndex = 3
        Me.chkExcel.Text = "Gerar relatório em Excel"
        '
        'chkRecupPelaDataFalta
        '
        Me.chkRecupPelaDataFalta.CustomTemplate = "TemporarioCheckBox"
        Me.chkRecupPelaDataFalta.ForeColor = System.Drawing.Color.Blue
        Me.chkRecupPelaDataFalta.Location = New System.Drawing.Point(24, 26)
        Me.chkRecupPelaDataFalta.Name = "chkRecupPelaDataFalta"
        Me.chkRecupPelaDataFalta.Size = New System.Drawing.Size(155, 24)
        Me.chkRecupPelaDataFalta.TabIndex = 3
        Me.chkRecupPelaDataFalta.Text = "Pela data da falta"
        '
        'chkRecupPelaDataMedida
        '
        Me.chkRecupPelaDataMedida.Checked = True
        Me.chkRecupPelaDataMedida.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkRecupPelaDataMedida.CustomTemplate = "TemporarioCheckBox"
        Me.chkRecupPelaDataMedida.ForeColor = System.Drawing.Color.Blue
        Me.chkRecupPelaDataMedida.Location = New System.Drawing.Point(24, 2)
        Me.chkRecupPelaDataMedida.Name = "chkRecupPelaDataMedida"
        Me.chkRecupPelaDataMedida.Size = New System.Drawing.Size(155, 24)
        Me.chkRecupPelaDataMedida.TabIndex = 3
        Me.chkRecupPelaDataMedida.Text = "Pela data da medida"
        '
        'pnlTipoRecuperacao
        '
        Me.pnlTipoRecuperacao.Controls.Add(Me.chkRecupPelaDataFalta)
        Me.pnlTipoRecuperacao.Controls.Add(Me.chkRecupPelaDataMedida)
        Me.pnlTipoRecuperacao.Location = New System.Drawing.Point(41, 71)
        Me.pnlTipoRecuperacao.Name = "pnlTipoRecuperacao"
        Me.pnlTipoRecuperacao.Size = New System.Drawing.Size(187, 53)
        Me.pnlTipoRecuperacao.TabIndex = 5
        Me.pnlTipoRecuperacao.Visible = False
        '
        'DGAlunos
        '
        Me.DGAlunos.AllowDrag = False
        Me.DGAlunos.AllowUserToAddRows = False
        Me.DGAlunos.AllowUserToDeleteRows = False
        Me.DGAlunos.AllowUserToResizeColumns = False
        Me.DGAlunos.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.DGAlunos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGAlunos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.DGAlunos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGAlunos.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGAlunos.ColumnHeadersHeight = 26
        Me.DGAlunos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNumeroProcesso, Me.dgtNome, Me.dgtImprimir})
        Me.DGAlunos.CustomTemplate = "TemporarioNovoStyle"
        Me.DGAlunos.Location = New System.Drawing.Point(261, 9)
        Me.DGAlunos.Name = "DGAlunos"
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        DataGridViewCellStyle3.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGAlunos.RowHeadersVisible = False
        Me.DGAlunos.RowHeadersWidth = 50
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.DGAlunos.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGAlunos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.DGAlunos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGAlunos.Size = New System.Drawing.Size(483, 277)
        Me.DGAlunos.TabIndex = 3
        Me.DGAlunos.UseInternalPaging = False
        '
        'dgtNumeroProcesso
        '
        Me.dgtNumeroProcesso.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        Me.dgtNumeroProcesso.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgtNumeroProcesso.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtNumeroProcesso.HeaderText = "Processo"
        Me.dgtNumeroProcesso.Name = "dgtNumeroProcesso"
        Me.dgtNumeroProcesso.ReadOnly = True
        Me.dgtNumeroProcesso.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtNumeroProcesso.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtNumeroProcesso.Width = 70
        '
        'dgtNome
        '
        Me.dgtNome.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle6.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT", True)
        DataGridViewCellStyle6.Padding = New Gizmox.WebGUI.Forms.Padding(3, 0, 3, 0)
        Me.dgtNome.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgtNome.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        Me.dgtNome.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtNome.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtNome.Width = 333
        '
        'dgtImprimir
        '
        Me.dgtImprimir.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtImprimir.HeaderText = "Imprimir"
        Me.dgtImprimir.Name = "dgtImprimir"
        Me.dgtImprimir.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtImprimir.Width = 70
        '
        'chkSelecionarAlunos
        '
        Me.chkSelecionarAlunos.CustomTemplate = "TemporarioCheckBox"
        Me.chkSelecionarAlunos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelecionarAlunos.ForeColor = System.Drawing.Color.Blue
        Me.chkSelecionarAlunos.Location = New System.Drawing.Point(41, 183)
        Me.chkSelecionarAlunos.Name = "chkSelecionarAlunos"
        Me.chkSelecionarAlunos.Size = New System.Drawing.Size(170, 24)
        Me.chkSelecionarAlunos.TabIndex = 3
        Me.chkSelecionarAlunos.Text = "Selecionar aluno(s)"
        '
        'JEscolherDadosP012
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkSelecionarAlunos)
        Me.Controls.Add(Me.DGAlunos)
        Me.Controls.Add(Me.chkAssiduidadeFCT)
        Me.Controls.Add(Me.pnlTipoRecuperacao)
        Me.Controls.Add(Me.chkHorasFCTSumariosNormais)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkTodasTurmas)
        Me.Controls.Add(Me.chkNumHoras)
        Me.Controls.Add(Me.CkbFaltasRecuperadas)
        Me.Controls.Add(Me.cmbNomeMes)
        Me.Controls.Add(Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(259, 329)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.pnlTipoRecuperacao.ResumeLayout(False)
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cmbNomeMes As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkbFaltasRecuperadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNumHoras As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkHorasFCTSumariosNormais As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkRecupPelaDataFalta As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkRecupPelaDataMedida As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents pnlTipoRecuperacao As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents chkAssiduidadeFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DGAlunos As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNumeroProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtImprimir As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents chkSelecionarAlunos As Gizmox.WebGUI.Forms.CheckBox
End Class
