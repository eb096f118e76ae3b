<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP014e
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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbNormal = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbMenos90 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.ckbMaior90 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkModulosSitX = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(275, 171)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbNormal
        '
        Me.CkbNormal.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbNormal.Checked = True
        Me.CkbNormal.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbNormal.CustomTemplate = "TemporarioCheckBox"
        Me.CkbNormal.ForeColor = System.Drawing.Color.Blue
        Me.CkbNormal.Location = New System.Drawing.Point(30, 42)
        Me.CkbNormal.Name = "CkbNormal"
        Me.CkbNormal.Size = New System.Drawing.Size(250, 24)
        Me.CkbNormal.TabIndex = 3
        Me.CkbNormal.Text = "Registo completo"
        '
        'CkbMenos90
        '
        Me.CkbMenos90.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbMenos90.CustomTemplate = "TemporarioCheckBox"
        Me.CkbMenos90.ForeColor = System.Drawing.Color.Blue
        Me.CkbMenos90.Location = New System.Drawing.Point(30, 71)
        Me.CkbMenos90.Name = "CkbMenos90"
        Me.CkbMenos90.Size = New System.Drawing.Size(250, 24)
        Me.CkbMenos90.TabIndex = 4
        Me.CkbMenos90.Text = "<90"
        '
        'ckbMaior90
        '
        Me.ckbMaior90.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckbMaior90.CustomTemplate = "TemporarioCheckBox"
        Me.ckbMaior90.ForeColor = System.Drawing.Color.Blue
        Me.ckbMaior90.Location = New System.Drawing.Point(30, 101)
        Me.ckbMaior90.Name = "ckbMaior90"
        Me.ckbMaior90.Size = New System.Drawing.Size(250, 24)
        Me.ckbMaior90.TabIndex = 3
        Me.ckbMaior90.Text = ">= 90"
        '
        'chkModulosSitX
        '
        Me.chkModulosSitX.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkModulosSitX.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.chkModulosSitX.CustomTemplate = "TemporarioCheckBox"
        Me.chkModulosSitX.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkModulosSitX.ForeColor = System.Drawing.Color.Blue
        Me.chkModulosSitX.Location = New System.Drawing.Point(30, 135)
        Me.chkModulosSitX.Name = "chkModulosSitX"
        Me.chkModulosSitX.Size = New System.Drawing.Size(250, 24)
        Me.chkModulosSitX.TabIndex = 4
        Me.chkModulosSitX.Text = "Apenas módulos dos alunos com situação 'X'"
        '
        'JEscolherDadosP014e
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkModulosSitX)
        Me.Controls.Add(Me.ckbMaior90)
        Me.Controls.Add(Me.CkbMenos90)
        Me.Controls.Add(Me.CkbNormal)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(307, 207)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbNormal As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbMenos90 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents ckbMaior90 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkModulosSitX As Gizmox.WebGUI.Forms.CheckBox
End Class
