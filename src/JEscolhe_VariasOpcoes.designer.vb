<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_VariasOpcoes
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)

        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  Do not modify it
    'using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim DataGridViewTextBoxColumn16 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle85 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn2 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle86 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn3 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewTextBoxColumn4 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle88 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn5 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle89 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn6 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle90 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn7 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle91 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn8 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle92 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn9 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle93 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn10 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewTextBoxColumn11 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewTextBoxColumn12 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle94 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle95 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Dim DataGridViewTextBoxColumn14 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewTextBoxColumn15 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
        Dim DataGridViewCellStyle96 As Gizmox.WebGUI.Forms.DataGridViewCellStyle = New Gizmox.WebGUI.Forms.DataGridViewCellStyle()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.dgtNumBI = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.clb = New Gizmox.WebGUI.Forms.CheckedListBox()
        Me.gb = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        DataGridViewTextBoxColumn16 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn2 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn3 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn4 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn5 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn6 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn7 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn8 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn9 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn10 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn11 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn12 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Dim DataGridViewTextBoxColumn13 As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn14 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        DataGridViewTextBoxColumn15 = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.gb.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(317, 236)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'DataGridViewTextBoxColumn16
        '
        DataGridViewCellStyle85.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle85.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn16.DefaultCellStyle = DataGridViewCellStyle85
        DataGridViewTextBoxColumn16.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn16.HeaderText = "L."
        DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        DataGridViewTextBoxColumn16.ReadOnly = True
        DataGridViewTextBoxColumn16.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn16.ToolTipText = "Linha"
        DataGridViewTextBoxColumn16.Width = 20
        '
        'DataGridViewTextBoxColumn2
        '
        DataGridViewCellStyle86.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle86.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle86
        DataGridViewTextBoxColumn2.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn2.HeaderText = "L.BI"
        DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        DataGridViewTextBoxColumn2.ReadOnly = True
        DataGridViewTextBoxColumn2.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn2.ToolTipText = "LocBI"
        DataGridViewTextBoxColumn2.Width = 40
        '
        'DataGridViewTextBoxColumn3
        '
        DataGridViewTextBoxColumn3.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn3.HeaderText = "Nome"
        DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        DataGridViewTextBoxColumn3.ReadOnly = True
        DataGridViewTextBoxColumn3.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn3.ToolTipText = "Nome"
        DataGridViewTextBoxColumn3.Width = 155
        '
        'DataGridViewTextBoxColumn4
        '
        DataGridViewCellStyle88.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle88.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle88
        DataGridViewTextBoxColumn4.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn4.HeaderText = "Nascim."
        DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        DataGridViewTextBoxColumn4.ReadOnly = True
        DataGridViewTextBoxColumn4.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn4.ToolTipText = "DataNasc"
        DataGridViewTextBoxColumn4.Width = 75
        '
        'DataGridViewTextBoxColumn5
        '
        DataGridViewCellStyle89.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle89.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle89
        DataGridViewTextBoxColumn5.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn5.HeaderText = "S"
        DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        DataGridViewTextBoxColumn5.ReadOnly = True
        DataGridViewTextBoxColumn5.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn5.ToolTipText = "Sexo"
        DataGridViewTextBoxColumn5.Width = 20
        '
        'DataGridViewTextBoxColumn6
        '
        DataGridViewCellStyle90.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle90.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle90
        DataGridViewTextBoxColumn6.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn6.HeaderText = "T"
        DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        DataGridViewTextBoxColumn6.ReadOnly = True
        DataGridViewTextBoxColumn6.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn6.ToolTipText = "TipoAluno"
        DataGridViewTextBoxColumn6.Width = 20
        '
        'DataGridViewTextBoxColumn7
        '
        DataGridViewCellStyle91.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle91.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn7.DefaultCellStyle = DataGridViewCellStyle91
        DataGridViewTextBoxColumn7.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn7.HeaderText = "Turma"
        DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        DataGridViewTextBoxColumn7.ReadOnly = True
        DataGridViewTextBoxColumn7.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn7.ToolTipText = "Turma"
        DataGridViewTextBoxColumn7.Width = 50
        '
        'DataGridViewTextBoxColumn8
        '
        DataGridViewCellStyle92.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle92.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle92
        DataGridViewTextBoxColumn8.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn8.HeaderText = "Proc."
        DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        DataGridViewTextBoxColumn8.ReadOnly = True
        DataGridViewTextBoxColumn8.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn8.ToolTipText = "NumProcesso"
        DataGridViewTextBoxColumn8.Width = 50
        '
        'DataGridViewTextBoxColumn9
        '
        DataGridViewCellStyle93.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle93.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle93
        DataGridViewTextBoxColumn9.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn9.HeaderText = "Num"
        DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        DataGridViewTextBoxColumn9.ReadOnly = True
        DataGridViewTextBoxColumn9.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn9.ToolTipText = "NumAluno"
        DataGridViewTextBoxColumn9.Width = 50
        '
        'DataGridViewTextBoxColumn10
        '
        DataGridViewTextBoxColumn10.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn10.HeaderText = "NomePai"
        DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        DataGridViewTextBoxColumn10.ReadOnly = True
        DataGridViewTextBoxColumn10.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn10.ToolTipText = "NomePai"
        DataGridViewTextBoxColumn10.Width = 132
        '
        'DataGridViewTextBoxColumn11
        '
        DataGridViewTextBoxColumn11.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn11.HeaderText = "NomeMae"
        DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        DataGridViewTextBoxColumn11.ReadOnly = True
        DataGridViewTextBoxColumn11.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn11.ToolTipText = "NomeMae"
        DataGridViewTextBoxColumn11.Width = 132
        '
        'DataGridViewTextBoxColumn12
        '
        DataGridViewCellStyle94.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle94.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle94
        DataGridViewTextBoxColumn12.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn12.HeaderText = "D"
        DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        DataGridViewTextBoxColumn12.ReadOnly = True
        DataGridViewTextBoxColumn12.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn12.ToolTipText = "NaturalDistrito"
        DataGridViewTextBoxColumn12.Width = 40
        '
        'DataGridViewTextBoxColumn13
        '
        DataGridViewCellStyle95.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle95.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle95
        DataGridViewTextBoxColumn13.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn13.HeaderText = "C"
        DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        DataGridViewTextBoxColumn13.ReadOnly = True
        DataGridViewTextBoxColumn13.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn13.ToolTipText = "NaturalConcelho"
        DataGridViewTextBoxColumn13.Width = 40
        '
        'DataGridViewTextBoxColumn14
        '
        DataGridViewTextBoxColumn14.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn14.HeaderText = "N.Freguesia"
        DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        DataGridViewTextBoxColumn14.ReadOnly = True
        DataGridViewTextBoxColumn14.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn14.ToolTipText = "NaturalFrequesia"
        DataGridViewTextBoxColumn14.Width = 80
        '
        'DataGridViewTextBoxColumn15
        '
        DataGridViewTextBoxColumn15.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        DataGridViewTextBoxColumn15.HeaderText = " "
        DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        DataGridViewTextBoxColumn15.ReadOnly = True
        DataGridViewTextBoxColumn15.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        DataGridViewTextBoxColumn15.Width = 20
        '
        'dgtNumBI
        '
        DataGridViewCellStyle96.Alignment = Gizmox.WebGUI.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle96.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.dgtNumBI.DefaultCellStyle = DataGridViewCellStyle96
        Me.dgtNumBI.DefaultHeaderCellType = GetType(Gizmox.WebGUI.Forms.DataGridViewColumnHeaderCell)
        Me.dgtNumBI.HeaderText = "NumBI"
        Me.dgtNumBI.Name = "dgtNumBI"
        Me.dgtNumBI.ReadOnly = True
        Me.dgtNumBI.Resizable = Gizmox.WebGUI.Forms.DataGridViewTriState.[False]
        Me.dgtNumBI.ToolTipText = "NumBI"
        Me.dgtNumBI.Width = 65
        '
        'clb
        '
        Me.clb.CustomTemplate = "CheckedListBox"
        Me.clb.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.clb.ForeColor = System.Drawing.Color.Blue
        Me.clb.Location = New System.Drawing.Point(3, 17)
        Me.clb.Name = "clb"
        Me.clb.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiExtended
        Me.clb.Size = New System.Drawing.Size(324, 180)
        Me.clb.TabIndex = 0
        '
        'gb
        '
        Me.gb.Controls.Add(Me.clb)
        Me.gb.CustomTemplate = "TemporarioTitulo"
        Me.gb.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gb.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gb.ForeColor = System.Drawing.Color.Blue
        Me.gb.Location = New System.Drawing.Point(12, 9)
        Me.gb.Name = "gb"
        Me.gb.Size = New System.Drawing.Size(330, 207)
        Me.gb.TabIndex = 3
        Me.gb.TabStop = False
        Me.gb.Text = "..."
        '
        'JEscolhe_VariasOpcoes
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.gb)
        Me.CustomTemplate = "PopUpMove  PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(353, 270)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        Me.gb.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents dgtNumBI As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Private WithEvents clb As Gizmox.WebGUI.Forms.CheckedListBox
    Private WithEvents gb As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
