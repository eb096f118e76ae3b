<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JEscolherDadosP030
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Dim Label2 As Gizmox.WebGUI.Forms.Label
        Dim DataGridViewCellStyle1 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DGAlunos = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtNumeroProcesso = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtNome = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.dgtImprimir = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Label2 = New Gizmox.WebGUI.Forms.Label()
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(13, 11)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(23, 16)
        Label1.TabIndex = 5
        Label1.Text = "De"
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(142, 11)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(24, 14)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(550, 348)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(39, 8)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(98, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(169, 8)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(98, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkTodos
        '
        Me.chkTodos.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTodos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodos.Location = New System.Drawing.Point(528, 40)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Size = New System.Drawing.Size(19, 22)
        Me.chkTodos.TabIndex = 4
        '
        'DGAlunos
        '
        Me.DGAlunos.AllowDrag = False
        Me.DGAlunos.AllowUserToAddRows = False
        Me.DGAlunos.AllowUserToDeleteRows = False
        Me.DGAlunos.AllowUserToResizeColumns = False
        Me.DGAlunos.AllowUserToResizeRows = False
        DataGridViewCellStyle1.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.DGAlunos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.WhiteSmoke)
        Me.DGAlunos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Fixed3D
        Me.DGAlunos.CellBorderStyle = Gizmox.WebGUI.Forms.DataGridViewCellBorderStyle.None
        DataGridViewCellStyle2.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle2.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DGAlunos.ColumnHeadersHeight = 26
        Me.DGAlunos.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtNumeroProcesso, Me.dgtNome, Me.dgtImprimir})
        Me.DGAlunos.CustomTemplate = "TemporarioNovoStyle"
        Me.DGAlunos.Location = New System.Drawing.Point(12, 37)
        Me.DGAlunos.Name = "DGAlunos"
        DataGridViewCellStyle3.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle3.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle3.WrapMode = Gizmox.WebGUI.Forms.DataGridViewTriState.[True]
        Me.DGAlunos.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGAlunos.RowHeadersVisible = False
        Me.DGAlunos.RowHeadersWidth = 50
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DGAlunos.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DGAlunos.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.DGAlunos.Size = New System.Drawing.Size(563, 305)
        Me.DGAlunos.TabIndex = 3
        Me.DGAlunos.UseInternalPaging = False
        '
        'dgtNumeroProcesso
        '
        Me.dgtNumeroProcesso.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle5.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle5.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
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
        DataGridViewCellStyle6.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewCellStyle6.Padding = New Gizmox.WebGUI.Forms.Padding(3, 0, 3, 0)
        Me.dgtNome.DefaultCellStyle = DataGridViewCellStyle6
        Me.dgtNome.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtNome.HeaderText = "Nome"
        Me.dgtNome.Name = "dgtNome"
        Me.dgtNome.ReadOnly = True
        Me.dgtNome.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtNome.SortMode = Gizmox.WebGUI.Forms.DataGridViewColumnSortMode.NotSortable
        Me.dgtNome.Width = 433
        '
        'dgtImprimir
        '
        DataGridViewCellStyle7.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle7.NullValue = False
        Me.dgtImprimir.DefaultCellStyle = DataGridViewCellStyle7
        Me.dgtImprimir.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtImprimir.HeaderText = " "
        Me.dgtImprimir.Name = "dgtImprimir"
        Me.dgtImprimir.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtImprimir.Width = 40
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(9, 348)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(177, 24)
        Me.chkExcel.TabIndex = 5
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'JEscolherDadosP030
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkTodos)
        Me.Controls.Add(Me.DGAlunos)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(586, 379)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        CType(Me.DGAlunos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DGAlunos As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtNumeroProcesso As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtNome As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents dgtImprimir As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
End Class
