<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JConfigurarP084
    Inherits InovarMais.Core.Web.FormBase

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
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbPAP = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkMediaCursoDecLei139 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkLetraPreta = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkObs = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMedia = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DGDisciplina = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNomeDisciplina = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtImprimir = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkObsMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        CType(Me.DGDisciplina, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(548, 321)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbFCT
        '
        Me.CkbFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbFCT.Checked = True
        Me.CkbFCT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbFCT.CustomTemplate = "TemporarioCheckBox"
        Me.CkbFCT.ForeColor = System.Drawing.Color.Blue
        Me.CkbFCT.Location = New System.Drawing.Point(363, 35)
        Me.CkbFCT.Name = "CkbFCT"
        Me.CkbFCT.Size = New System.Drawing.Size(211, 24)
        Me.CkbFCT.TabIndex = 3
        Me.CkbFCT.Text = "Imprimir FCT"
        '
        'CkbPAP
        '
        Me.CkbPAP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbPAP.Checked = True
        Me.CkbPAP.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbPAP.CustomTemplate = "TemporarioCheckBox"
        Me.CkbPAP.ForeColor = System.Drawing.Color.Blue
        Me.CkbPAP.Location = New System.Drawing.Point(363, 68)
        Me.CkbPAP.Name = "CkbPAP"
        Me.CkbPAP.Size = New System.Drawing.Size(211, 24)
        Me.CkbPAP.TabIndex = 4
        Me.CkbPAP.Text = "Imprimir PAP"
        '
        'chkMediaCursoDecLei139
        '
        Me.chkMediaCursoDecLei139.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMediaCursoDecLei139.CustomTemplate = "TemporarioCheckBox"
        Me.chkMediaCursoDecLei139.ForeColor = System.Drawing.Color.Blue
        Me.chkMediaCursoDecLei139.Location = New System.Drawing.Point(363, 200)
        Me.chkMediaCursoDecLei139.Name = "chkMediaCursoDecLei139"
        Me.chkMediaCursoDecLei139.Size = New System.Drawing.Size(211, 24)
        Me.chkMediaCursoDecLei139.TabIndex = 5
        Me.chkMediaCursoDecLei139.Text = "Média do curso (DL 139)"
        Me.ToolTip1.SetToolTip(Me.chkMediaCursoDecLei139, "Média do Curso sem a disciplina de Educação Física")
        '
        'chkLetraPreta
        '
        Me.chkLetraPreta.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLetraPreta.CustomTemplate = "TemporarioCheckBox"
        Me.chkLetraPreta.ForeColor = System.Drawing.Color.Blue
        Me.chkLetraPreta.Location = New System.Drawing.Point(363, 233)
        Me.chkLetraPreta.Name = "chkLetraPreta"
        Me.chkLetraPreta.Size = New System.Drawing.Size(211, 24)
        Me.chkLetraPreta.TabIndex = 5
        Me.chkLetraPreta.Text = "Sem letras cinzentas"
        Me.ToolTip1.SetToolTip(Me.chkLetraPreta, "Todos os textos têm côr preta.")
        '
        'chkObs
        '
        Me.chkObs.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkObs.Checked = True
        Me.chkObs.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkObs.CustomTemplate = "TemporarioCheckBox"
        Me.chkObs.ForeColor = System.Drawing.Color.Blue
        Me.chkObs.Location = New System.Drawing.Point(363, 101)
        Me.chkObs.Name = "chkObs"
        Me.chkObs.Size = New System.Drawing.Size(211, 24)
        Me.chkObs.TabIndex = 4
        Me.chkObs.Text = "Imprimir observações (vazias)"
        '
        'chkMedia
        '
        Me.chkMedia.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMedia.Checked = True
        Me.chkMedia.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMedia.CustomTemplate = "TemporarioCheckBox"
        Me.chkMedia.ForeColor = System.Drawing.Color.Blue
        Me.chkMedia.Location = New System.Drawing.Point(363, 167)
        Me.chkMedia.Name = "chkMedia"
        Me.chkMedia.Size = New System.Drawing.Size(211, 24)
        Me.chkMedia.TabIndex = 4
        Me.chkMedia.Text = "Imprimir média final"
        '
        'DGDisciplina
        '
        Me.DGDisciplina.AllowDrag = False
        Me.DGDisciplina.AllowUserToAddRows = False
        Me.DGDisciplina.AllowUserToDeleteRows = False
        Me.DGDisciplina.AllowUserToResizeColumns = False
        Me.DGDisciplina.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplina.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGDisciplina.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.DGDisciplina.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGDisciplina.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGDisciplina.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGDisciplina.ColumnHeadersHeight = 26
        Me.DGDisciplina.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNomeDisciplina, Me.dgtImprimir})
        Me.DGDisciplina.CustomTemplate = "TemporarioNovoStyle"
        Me.DGDisciplina.Location = New System.Drawing.Point(10, 10)
        Me.DGDisciplina.Name = "DGDisciplina"
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle3.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGDisciplina.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGDisciplina.RowHeadersVisible = False
        Me.DGDisciplina.RowHeadersWidth = 50
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplina.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGDisciplina.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGDisciplina.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGDisciplina.Size = New System.Drawing.Size(344, 336)
        Me.DGDisciplina.TabIndex = 0
        Me.DGDisciplina.UseInternalPaging = False
        '
        'dgtNomeDisciplina
        '
        Me.dgtNomeDisciplina.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle5.Padding = New Gizmox.WebGUI.Forms.Padding(3, 0, 3, 0)
        Me.dgtNomeDisciplina.DefaultCellStyle = DataGridViewCellStyle5
        Me.dgtNomeDisciplina.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtNomeDisciplina.HeaderText = "Disciplina"
        Me.dgtNomeDisciplina.Name = "dgtNomeDisciplina"
        Me.dgtNomeDisciplina.ReadOnly = True
        Me.dgtNomeDisciplina.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtNomeDisciplina.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtNomeDisciplina.Width = 265
        '
        'dgtImprimir
        '
        Me.dgtImprimir.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        Me.dgtImprimir.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtImprimir.HeaderText = "Imprimir"
        Me.dgtImprimir.Name = "dgtImprimir"
        Me.dgtImprimir.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtImprimir.Width = 90
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(363, 266)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(211, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkObsMatricula
        '
        Me.chkObsMatricula.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkObsMatricula.CustomTemplate = "TemporarioCheckBox"
        Me.chkObsMatricula.ForeColor = System.Drawing.Color.Blue
        Me.chkObsMatricula.Location = New System.Drawing.Point(363, 134)
        Me.chkObsMatricula.Name = "chkObsMatricula"
        Me.chkObsMatricula.Size = New System.Drawing.Size(211, 24)
        Me.chkObsMatricula.TabIndex = 4
        Me.chkObsMatricula.Text = "Imprimir observações (das matriculas)"
        '
        'JConfigurarP084
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkObsMatricula)
        Me.Controls.Add(Me.chkLetraPreta)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkMediaCursoDecLei139)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.DGDisciplina)
        Me.Controls.Add(Me.chkMedia)
        Me.Controls.Add(Me.chkObs)
        Me.Controls.Add(Me.CkbPAP)
        Me.Controls.Add(Me.CkbFCT)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(589, 358)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        CType(Me.DGDisciplina, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbPAP As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkObs As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMedia As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DGDisciplina As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNomeDisciplina As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtImprimir As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMediaCursoDecLei139 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkLetraPreta As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkObsMatricula As Gizmox.WebGUI.Forms.CheckBox
End Class
