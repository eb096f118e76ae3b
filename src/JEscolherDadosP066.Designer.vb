<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP066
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button
        Me.cmbNomeMes = New Gizmox.WebGUI.Forms.ComboBox
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.CkbSemRegistos = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkComRegistosManual = New Gizmox.WebGUI.Forms.CheckBox
        Me.chkComRegistosCompleto = New Gizmox.WebGUI.Forms.CheckBox
        Me.cmbProfessor = New Gizmox.WebGUI.Forms.ComboBox
        Me.cmbDisciplina = New Gizmox.WebGUI.Forms.ComboBox
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label
        Dim Label3 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(20, 99)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(56, 23)
        Label1.TabIndex = 3
        Label1.Text = "Mês"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(24, 37)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(53, 23)
        Label2.TabIndex = 3
        Label2.Text = "Professor"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Label3.CustomTemplate = "TemporarioLegendas"
        Label3.ForeColor = System.Drawing.Color.Blue
        Label3.Location = New System.Drawing.Point(20, 67)
        Label3.Name = "Label3"
        Label3.Size = New System.Drawing.Size(56, 23)
        Label3.TabIndex = 3
        Label3.Text = "Disciplina"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(332, 218)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        Me.BtImprimir.Visible = False
        '
        'cmbNomeMes
        '
        Me.cmbNomeMes.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbNomeMes.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbNomeMes.CustomTemplate = "TemporarioComboBox"
        Me.cmbNomeMes.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbNomeMes.ForeColor = System.Drawing.Color.DimGray
        Me.cmbNomeMes.Location = New System.Drawing.Point(78, 100)
        Me.cmbNomeMes.MaxDropDownItems = 12
        Me.cmbNomeMes.Name = "cmbNomeMes"
        Me.cmbNomeMes.Size = New System.Drawing.Size(147, 21)
        Me.cmbNomeMes.TabIndex = 4
        '
        'CkbSemRegistos
        '
        Me.CkbSemRegistos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbSemRegistos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbSemRegistos.ForeColor = System.Drawing.Color.Blue
        Me.CkbSemRegistos.Location = New System.Drawing.Point(75, 131)
        Me.CkbSemRegistos.Name = "CkbSemRegistos"
        Me.CkbSemRegistos.Size = New System.Drawing.Size(146, 24)
        Me.CkbSemRegistos.TabIndex = 3
        Me.CkbSemRegistos.Text = "Sem registos"
        '
        'chkComRegistosManual
        '
        Me.chkComRegistosManual.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkComRegistosManual.CustomTemplate = "TemporarioCheckBox"
        Me.chkComRegistosManual.ForeColor = System.Drawing.Color.Blue
        Me.chkComRegistosManual.Location = New System.Drawing.Point(75, 155)
        Me.chkComRegistosManual.Name = "chkComRegistosManual"
        Me.chkComRegistosManual.Size = New System.Drawing.Size(146, 24)
        Me.chkComRegistosManual.TabIndex = 3
        Me.chkComRegistosManual.Text = "Com registos (manual)"
        '
        'chkComRegistosCompleto
        '
        Me.chkComRegistosCompleto.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkComRegistosCompleto.CustomTemplate = "TemporarioCheckBox"
        Me.chkComRegistosCompleto.ForeColor = System.Drawing.Color.Blue
        Me.chkComRegistosCompleto.Location = New System.Drawing.Point(75, 179)
        Me.chkComRegistosCompleto.Name = "chkComRegistosCompleto"
        Me.chkComRegistosCompleto.Size = New System.Drawing.Size(147, 24)
        Me.chkComRegistosCompleto.TabIndex = 3
        Me.chkComRegistosCompleto.Text = "Com registos (completo)"
        '
        'cmbProfessor
        '
        Me.cmbProfessor.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbProfessor.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbProfessor.CustomTemplate = "TemporarioComboBox"
        Me.cmbProfessor.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbProfessor.DropDownWidth = 300
        Me.cmbProfessor.ForeColor = System.Drawing.Color.DimGray
        Me.cmbProfessor.Location = New System.Drawing.Point(78, 38)
        Me.cmbProfessor.MaxDropDownItems = 12
        Me.cmbProfessor.Name = "cmbProfessor"
        Me.cmbProfessor.Size = New System.Drawing.Size(277, 21)
        Me.cmbProfessor.TabIndex = 4
        '
        'cmbDisciplina
        '
        Me.cmbDisciplina.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbDisciplina.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.cmbDisciplina.CustomTemplate = "TemporarioComboBox"
        Me.cmbDisciplina.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbDisciplina.DropDownWidth = 300
        Me.cmbDisciplina.ForeColor = System.Drawing.Color.DimGray
        Me.cmbDisciplina.Location = New System.Drawing.Point(78, 68)
        Me.cmbDisciplina.MaxDropDownItems = 12
        Me.cmbDisciplina.Name = "cmbDisciplina"
        Me.cmbDisciplina.Size = New System.Drawing.Size(277, 21)
        Me.cmbDisciplina.TabIndex = 4
        '
        'JEscolherDadosP066
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.cmbDisciplina)
        Me.Controls.Add(Label3)
        Me.Controls.Add(Me.cmbProfessor)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Me.chkComRegistosCompleto)
        Me.Controls.Add(Me.chkComRegistosManual)
        Me.Controls.Add(Me.CkbSemRegistos)
        Me.Controls.Add(Me.cmbNomeMes)
        Me.Controls.Add(Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(364, 252)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cmbNomeMes As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkbSemRegistos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkComRegistosManual As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkComRegistosCompleto As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cmbProfessor As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents cmbDisciplina As Gizmox.WebGUI.Forms.ComboBox
End Class
