<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP053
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
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkFaltasRecuperadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasTurmas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Bottom
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(173, 78)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'chkFaltasRecuperadas
        '
        Me.chkFaltasRecuperadas.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasRecuperadas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkFaltasRecuperadas.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasRecuperadas.Location = New System.Drawing.Point(31, 11)
        Me.chkFaltasRecuperadas.Name = "chkFaltasRecuperadas"
        Me.chkFaltasRecuperadas.Size = New System.Drawing.Size(167, 24)
        Me.chkFaltasRecuperadas.TabIndex = 3
        Me.chkFaltasRecuperadas.Text = "Incluir faltas recuperadas"
        '
        'chkTodasTurmas
        '
        Me.chkTodasTurmas.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodasTurmas.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkTodasTurmas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasTurmas.Location = New System.Drawing.Point(31, 45)
        Me.chkTodasTurmas.Name = "chkTodasTurmas"
        Me.chkTodasTurmas.Size = New System.Drawing.Size(169, 24)
        Me.chkTodasTurmas.TabIndex = 3
        Me.chkTodasTurmas.Text = "Imprimir todas as turmas"
        '
        'JEscolherDadosP053
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkTodasTurmas)
        Me.Controls.Add(Me.chkFaltasRecuperadas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(214, 112)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkFaltasRecuperadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasTurmas As Gizmox.WebGUI.Forms.CheckBox
End Class
