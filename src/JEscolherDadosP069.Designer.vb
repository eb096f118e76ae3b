<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JEscolherDadosP069
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.cmbNomeMes = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkOrdemNaTurma = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFI = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFJ = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(36, 24)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(44, 18)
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
        Me.BtImprimir.Location = New System.Drawing.Point(229, 139)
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
        Me.cmbNomeMes.Location = New System.Drawing.Point(82, 21)
        Me.cmbNomeMes.MaxDropDownItems = 12
        Me.cmbNomeMes.Name = "cmbNomeMes"
        Me.cmbNomeMes.Size = New System.Drawing.Size(147, 21)
        Me.cmbNomeMes.TabIndex = 4
        '
        'chkOrdemNaTurma
        '
        Me.chkOrdemNaTurma.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkOrdemNaTurma.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemNaTurma.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemNaTurma.Location = New System.Drawing.Point(18, 103)
        Me.chkOrdemNaTurma.Name = "chkOrdemNaTurma"
        Me.chkOrdemNaTurma.Size = New System.Drawing.Size(228, 24)
        Me.chkOrdemNaTurma.TabIndex = 3
        Me.chkOrdemNaTurma.Text = "Ordenar por número de ordem na turma"
        Me.ToolTip1.SetToolTip(Me.chkOrdemNaTurma, "Ordenar os alunos por número de ordem na turma")
        '
        'chkFI
        '
        Me.chkFI.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFI.Checked = True
        Me.chkFI.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkFI.CustomTemplate = "TemporarioCheckBox"
        Me.chkFI.ForeColor = System.Drawing.Color.Blue
        Me.chkFI.Location = New System.Drawing.Point(18, 53)
        Me.chkFI.Name = "chkFI"
        Me.chkFI.Size = New System.Drawing.Size(228, 24)
        Me.chkFI.TabIndex = 3
        Me.chkFI.Text = "Faltas injustificadas"
        '
        'chkFJ
        '
        Me.chkFJ.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFJ.CustomTemplate = "TemporarioCheckBox"
        Me.chkFJ.ForeColor = System.Drawing.Color.Blue
        Me.chkFJ.Location = New System.Drawing.Point(18, 77)
        Me.chkFJ.Name = "chkFJ"
        Me.chkFJ.Size = New System.Drawing.Size(228, 24)
        Me.chkFJ.TabIndex = 3
        Me.chkFJ.Text = "Faltas justificadas"
        '
        'JEscolherDadosP069
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkFJ)
        Me.Controls.Add(Me.chkFI)
        Me.Controls.Add(Me.chkOrdemNaTurma)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.cmbNomeMes)
        Me.Controls.Add(Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 185)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cmbNomeMes As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkOrdemNaTurma As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFI As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFJ As Gizmox.WebGUI.Forms.CheckBox
End Class
