<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP079a
    Inherits InovarMais.Core.Web.FormBase

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Together control component
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Together Control
    'It can be modified using the Together Control.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.cmbDia = New Gizmox.WebGUI.Forms.ComboBox()
        Me.lbTurma = New Gizmox.WebGUI.Forms.Label()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbHora = New Gizmox.WebGUI.Forms.ComboBox()
        Me.cmbDisciplina = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(0, Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(330, 146)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'cmbDia
        '
        Me.cmbDia.BackColor = System.Drawing.Color.White
        Me.cmbDia.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDia.CustomTemplate = "TemporarioComboBox"
        Me.cmbDia.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDia.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDia.Location = New System.Drawing.Point(61, 14)
        Me.cmbDia.Name = "cmbDia"
        Me.cmbDia.Size = New System.Drawing.Size(109, 21)
        Me.cmbDia.TabIndex = 6
        '
        'lbTurma
        '
        Me.lbTurma.CustomTemplate = "TemporarioLegendasLeft"
        Me.lbTurma.ForeColor = System.Drawing.Color.Blue
        Me.lbTurma.Location = New System.Drawing.Point(8, 13)
        Me.lbTurma.Name = "lbTurma"
        Me.lbTurma.Size = New System.Drawing.Size(29, 23)
        Me.lbTurma.TabIndex = 5
        Me.lbTurma.Text = "Dia"
        Me.lbTurma.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.CustomTemplate = "TemporarioLegendasLeft"
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(8, 46)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 23)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Hora"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbHora
        '
        Me.cmbHora.BackColor = System.Drawing.Color.White
        Me.cmbHora.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbHora.CustomTemplate = "TemporarioComboBox"
        Me.cmbHora.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbHora.ForeColor = System.Drawing.Color.DimGray
        Me.cmbHora.Location = New System.Drawing.Point(61, 47)
        Me.cmbHora.Name = "cmbHora"
        Me.cmbHora.Size = New System.Drawing.Size(109, 21)
        Me.cmbHora.TabIndex = 6
        '
        'cmbDisciplina
        '
        Me.cmbDisciplina.BackColor = System.Drawing.Color.White
        Me.cmbDisciplina.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDisciplina.CustomTemplate = "TemporarioComboBox"
        Me.cmbDisciplina.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisciplina.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDisciplina.Location = New System.Drawing.Point(61, 82)
        Me.cmbDisciplina.Name = "cmbDisciplina"
        Me.cmbDisciplina.Size = New System.Drawing.Size(285, 21)
        Me.cmbDisciplina.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.CustomTemplate = "TemporarioLegendasLeft"
        Me.Label2.ForeColor = System.Drawing.Color.Blue
        Me.Label2.Location = New System.Drawing.Point(8, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 23)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Disciplina"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(8, 114)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(125, 24)
        Me.chkWord.TabIndex = 3
        Me.chkWord.Text = "Imprimir em Word"
        '
        'JEscolherDadosP079a
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cmbDisciplina)
        Me.Controls.Add(Me.cmbHora)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbTurma)
        Me.Controls.Add(Me.cmbDia)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(355, 172)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents cmbDia As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents lbTurma As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbHora As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents cmbDisciplina As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
End Class
