<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP017
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbMediaGlobal = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkModulo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(338, 104)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbMediaGlobal
        '
        Me.CkbMediaGlobal.CustomTemplate = "TemporarioCheckBox"
        Me.CkbMediaGlobal.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbMediaGlobal.ForeColor = System.Drawing.Color.Blue
        Me.CkbMediaGlobal.Location = New System.Drawing.Point(16, 67)
        Me.CkbMediaGlobal.Name = "CkbMediaGlobal"
        Me.CkbMediaGlobal.Size = New System.Drawing.Size(363, 24)
        Me.CkbMediaGlobal.TabIndex = 3
        Me.CkbMediaGlobal.Text = "Mostrar média global mesmo para alunos com anos não concluídos"
        '
        'chkModulo
        '
        Me.chkModulo.CustomTemplate = "TemporarioCheckBox"
        Me.chkModulo.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkModulo.ForeColor = System.Drawing.Color.Blue
        Me.chkModulo.Location = New System.Drawing.Point(16, 38)
        Me.chkModulo.Name = "chkModulo"
        Me.chkModulo.Size = New System.Drawing.Size(363, 24)
        Me.chkModulo.TabIndex = 4
        Me.chkModulo.Text = "Cálculo das médias a partir das classificações dos módulos"
        '
        'chkDisciplinas
        '
        Me.chkDisciplinas.Checked = True
        Me.chkDisciplinas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkDisciplinas.CustomTemplate = "TemporarioCheckBox"
        Me.chkDisciplinas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.chkDisciplinas.Location = New System.Drawing.Point(17, 8)
        Me.chkDisciplinas.Name = "chkDisciplinas"
        Me.chkDisciplinas.Size = New System.Drawing.Size(363, 24)
        Me.chkDisciplinas.TabIndex = 4
        Me.chkDisciplinas.Text = "Cálculo das médias a partir das médias das disciplinas"
        '
        'JEscolherDadosP017
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkDisciplinas)
        Me.Controls.Add(Me.chkModulo)
        Me.Controls.Add(Me.CkbMediaGlobal)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(387, 138)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbMediaGlobal As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkModulo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkDisciplinas As Gizmox.WebGUI.Forms.CheckBox

End Class
