Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP024
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The Gizmox Form Designer requires the following procedure
    'It can be modified using the Gizmox Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.btOk = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkOrdemProcesso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CheckBox1 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DG = New Gizmox.WebGUI.Forms.DataGridView()
        Me.dgtProfessor = New Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn()
        Me.ckbProfessor = New Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn()
        Me.chkDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        CType(Me.DG, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(6, 52)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(34, 17)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(6, 17)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 17)
        Label1.TabIndex = 5
        Label1.Text = "De"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'btOk
        '
        Me.btOk.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btOk.BackColor = System.Drawing.Color.White
        Me.btOk.CustomTemplate = "BtImprime_Style"
        Me.btOk.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btOk.ForeColor = System.Drawing.Color.Blue
        Me.btOk.Location = New System.Drawing.Point(565, 396)
        Me.btOk.Name = "btOk"
        Me.btOk.Size = New System.Drawing.Size(24, 26)
        Me.btOk.TabIndex = 0
        Me.btOk.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btOk, "Imprimir")
        '
        'chkOrdemProcesso
        '
        Me.chkOrdemProcesso.Checked = True
        Me.chkOrdemProcesso.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkOrdemProcesso.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemProcesso.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemProcesso.Location = New System.Drawing.Point(16, 114)
        Me.chkOrdemProcesso.Name = "chkOrdemProcesso"
        Me.chkOrdemProcesso.Size = New System.Drawing.Size(189, 24)
        Me.chkOrdemProcesso.TabIndex = 3
        Me.chkOrdemProcesso.Text = "Alunos por número de processo"
        Me.ToolTip1.SetToolTip(Me.chkOrdemProcesso, "Mostra os alunos com faltas pelo número de processo (sem esta opção os alunos ser" &
        "ão apresentados por número de ordem)")
        Me.chkOrdemProcesso.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CheckBox1.CustomTemplate = "TemporarioCheckBox"
        Me.CheckBox1.ForeColor = System.Drawing.Color.Blue
        Me.CheckBox1.Location = New System.Drawing.Point(561, 12)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(20, 20)
        Me.CheckBox1.TabIndex = 3
        '
        'DG
        '
        Me.DG.AllowDrag = False
        Me.DG.ColumnHeadersHeightSizeMode = Gizmox.WebGUI.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DG.Columns.AddRange(New Gizmox.WebGUI.Forms.DataGridViewColumn() {Me.dgtProfessor, Me.ckbProfessor})
        Me.DG.CustomTemplate = "TemporarioNovoStyle"
        Me.DG.Location = New System.Drawing.Point(205, 9)
        Me.DG.Name = "DG"
        Me.DG.RowTemplate.DefaultCellStyle.FormatProvider = New System.Globalization.CultureInfo("pt-PT")
        Me.DG.Size = New System.Drawing.Size(383, 375)
        Me.DG.TabIndex = 5
        Me.DG.UseInternalPaging = False
        '
        'dgtProfessor
        '
        Me.dgtProfessor.AutoSizeMode = Gizmox.WebGUI.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.dgtProfessor.HeaderText = "Professor"
        Me.dgtProfessor.Name = "dgtProfessor"
        Me.dgtProfessor.ReadOnly = True
        '
        'ckbProfessor
        '
        Me.ckbProfessor.HeaderText = " "
        Me.ckbProfessor.Name = "ckbProfessor"
        Me.ckbProfessor.Width = 30
        '
        'chkDataImpressao
        '
        Me.chkDataImpressao.Checked = True
        Me.chkDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDataImpressao.CustomTemplate = "TemporarioCheckBox"
        Me.chkDataImpressao.ForeColor = System.Drawing.Color.Blue
        Me.chkDataImpressao.Location = New System.Drawing.Point(16, 82)
        Me.chkDataImpressao.Name = "chkDataImpressao"
        Me.chkDataImpressao.Size = New System.Drawing.Size(170, 24)
        Me.chkDataImpressao.TabIndex = 3
        Me.chkDataImpressao.Text = "Mostrar data de impressão"
        Me.chkDataImpressao.Visible = False
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(44, 49)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataFim.TabIndex = 4
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(44, 14)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(89, 21)
        Me.DTPDataInicio.TabIndex = 3
        '
        'JEscolherDadosP024
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.chkDataImpressao)
        Me.Controls.Add(Me.chkOrdemProcesso)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.btOk)
        Me.Controls.Add(Me.DG)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(598, 431)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        CType(Me.DG, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents btOk As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CheckBox1 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DG As Gizmox.WebGUI.Forms.DataGridView
    Friend WithEvents dgtProfessor As Gizmox.WebGUI.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ckbProfessor As Gizmox.WebGUI.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents chkOrdemProcesso As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDataImpressao As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
End Class
