<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherMes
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
        Me.cmbNomeMes = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.CkbFaltasRecuperadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNumHoras = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label6 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label6
        '
        Label6.CustomTemplate = "TemporarioLegendas"
        Label6.ForeColor = System.Drawing.Color.Blue
        Label6.Location = New System.Drawing.Point(32, 49)
        Label6.Name = "Label1"
        Label6.Size = New System.Drawing.Size(44, 18)
        Label6.TabIndex = 3
        Label6.Text = "Mês"
        Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(230, 186)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(27, 27)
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
        Me.cmbNomeMes.Location = New System.Drawing.Point(78, 46)
        Me.cmbNomeMes.MaxDropDownItems = 12
        Me.cmbNomeMes.Name = "cmbNomeMes"
        Me.cmbNomeMes.Size = New System.Drawing.Size(147, 21)
        Me.cmbNomeMes.TabIndex = 4
        '
        'CkbFaltasRecuperadas
        '
        Me.CkbFaltasRecuperadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbFaltasRecuperadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbFaltasRecuperadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbFaltasRecuperadas.Location = New System.Drawing.Point(54, 77)
        Me.CkbFaltasRecuperadas.Name = "CkbFaltasRecuperadas"
        Me.CkbFaltasRecuperadas.Size = New System.Drawing.Size(170, 24)
        Me.CkbFaltasRecuperadas.TabIndex = 3
        Me.CkbFaltasRecuperadas.Text = "Incluir faltas recuperadas"
        '
        'chkNumHoras
        '
        Me.chkNumHoras.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNumHoras.Checked = True
        Me.chkNumHoras.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkNumHoras.CustomTemplate = "TemporarioCheckBox"
        Me.chkNumHoras.ForeColor = System.Drawing.Color.Blue
        Me.chkNumHoras.Location = New System.Drawing.Point(54, 101)
        Me.chkNumHoras.Name = "chkNumHoras"
        Me.chkNumHoras.Size = New System.Drawing.Size(170, 24)
        Me.chkNumHoras.TabIndex = 3
        Me.chkNumHoras.Text = "Validar nº mínimo de horas"
        '
        'chkTodasTurmas
        '
        Me.chkTodasTurmas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasTurmas.Location = New System.Drawing.Point(54, 125)
        Me.chkTodasTurmas.Name = "chkTodasTurmas"
        Me.chkTodasTurmas.Size = New System.Drawing.Size(170, 24)
        Me.chkTodasTurmas.TabIndex = 3
        Me.chkTodasTurmas.Text = "Imprimir todas as turmas"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(54, 150)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(170, 24)
        Me.chkExcel.TabIndex = 3
        Me.chkExcel.Text = "Gerar relatório em Excel"
        '
        'JEscolherMes
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkTodasTurmas)
        Me.Controls.Add(Me.chkNumHoras)
        Me.Controls.Add(Me.CkbFaltasRecuperadas)
        Me.Controls.Add(Me.cmbNomeMes)
        Me.Controls.Add(Label6)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 222)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cmbNomeMes As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkbFaltasRecuperadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNumHoras As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
End Class
