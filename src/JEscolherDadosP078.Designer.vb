<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP078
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.lbCargo = New Gizmox.WebGUI.Forms.Label()
        Me.cmbTurmas = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDatasMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        Me.txtObservacoes = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.chkAssinaCoordenadoraTecnica = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(500, 230)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 28)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'lbCargo
        '
        Me.lbCargo.CustomTemplate = "TemporarioLegendas"
        Me.lbCargo.ForeColor = System.Drawing.Color.Blue
        Me.lbCargo.Location = New System.Drawing.Point(22, 22)
        Me.lbCargo.Name = "lbCargo"
        Me.lbCargo.Size = New System.Drawing.Size(38, 23)
        Me.lbCargo.TabIndex = 3
        Me.lbCargo.Text = "Curso"
        '
        'cmbTurmas
        '
        Me.cmbTurmas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbTurmas.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbTurmas.CustomTemplate = "TemporarioComboBox"
        Me.cmbTurmas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbTurmas.ForeColor = System.Drawing.Color.DimGray
        Me.cmbTurmas.Location = New System.Drawing.Point(63, 19)
        Me.cmbTurmas.Name = "cmbTurmas"
        Me.cmbTurmas.Size = New System.Drawing.Size(451, 21)
        Me.cmbTurmas.TabIndex = 4
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(19, 145)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(263, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(19, 115)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(263, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkDatasMatricula
        '
        Me.chkDatasMatricula.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDatasMatricula.CustomTemplate = "TemporarioCheckBox"
        Me.chkDatasMatricula.ForeColor = System.Drawing.Color.Blue
        Me.chkDatasMatricula.Location = New System.Drawing.Point(20, 54)
        Me.chkDatasMatricula.Name = "chkDatasMatricula"
        Me.chkDatasMatricula.Size = New System.Drawing.Size(262, 24)
        Me.chkDatasMatricula.TabIndex = 4
        Me.chkDatasMatricula.Text = "Preencher Datas de Matricula"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.AllowDrag = False
        Me.txtObservacoes.Location = New System.Drawing.Point(20, 197)
        Me.txtObservacoes.MaxLength = 100
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtObservacoes.Size = New System.Drawing.Size(494, 21)
        Me.txtObservacoes.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(20, 176)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 18)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Observações"
        '
        'chkAssinaCoordenadoraTecnica
        '
        Me.chkAssinaCoordenadoraTecnica.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaCoordenadoraTecnica.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaCoordenadoraTecnica.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaCoordenadoraTecnica.Location = New System.Drawing.Point(19, 85)
        Me.chkAssinaCoordenadoraTecnica.Name = "chkAssinaCoordenadoraTecnica"
        Me.chkAssinaCoordenadoraTecnica.Size = New System.Drawing.Size(263, 24)
        Me.chkAssinaCoordenadoraTecnica.TabIndex = 5
        Me.chkAssinaCoordenadoraTecnica.Text = "Assinatura dos Serviços de Administração Escolar"
        '
        'JEscolherDadosP078
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkAssinaCoordenadoraTecnica)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtObservacoes)
        Me.Controls.Add(Me.chkDatasMatricula)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.cmbTurmas)
        Me.Controls.Add(Me.lbCargo)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(534, 267)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lbCargo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbTurmas As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDatasMatricula As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents txtObservacoes As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkAssinaCoordenadoraTecnica As Gizmox.WebGUI.Forms.CheckBox
End Class
