<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP008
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
        Me.CkbModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkHorasANQ = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkOrdemLecionados = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkValoresTempos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(229, 188)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbModulos
        '
        Me.CkbModulos.CustomTemplate = "TemporarioCheckBox"
        Me.CkbModulos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CkbModulos.ForeColor = System.Drawing.Color.Blue
        Me.CkbModulos.Location = New System.Drawing.Point(26, 13)
        Me.CkbModulos.Name = "CkbModulos"
        Me.CkbModulos.Size = New System.Drawing.Size(229, 24)
        Me.CkbModulos.TabIndex = 4
        Me.CkbModulos.Text = "Incluir módulos"
        '
        'chkHorasANQ
        '
        Me.chkHorasANQ.CustomTemplate = "TemporarioCheckBox"
        Me.chkHorasANQ.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkHorasANQ.ForeColor = System.Drawing.Color.Blue
        Me.chkHorasANQ.Location = New System.Drawing.Point(26, 71)
        Me.chkHorasANQ.Name = "chkHorasANQ"
        Me.chkHorasANQ.Size = New System.Drawing.Size(229, 24)
        Me.chkHorasANQ.TabIndex = 4
        Me.chkHorasANQ.Text = "Mostrar horas ANQ"
        Me.ToolTip1.SetToolTip(Me.chkHorasANQ, "Imprimir horas do referêncial da ANQ")
        '
        'chkOrdemLecionados
        '
        Me.chkOrdemLecionados.CustomTemplate = "TemporarioCheckBox"
        Me.chkOrdemLecionados.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOrdemLecionados.ForeColor = System.Drawing.Color.Blue
        Me.chkOrdemLecionados.Location = New System.Drawing.Point(41, 39)
        Me.chkOrdemLecionados.Name = "chkOrdemLecionados"
        Me.chkOrdemLecionados.Size = New System.Drawing.Size(199, 24)
        Me.chkOrdemLecionados.TabIndex = 4
        Me.chkOrdemLecionados.Text = "Módulos pela ordem de lecionação"
        Me.ToolTip1.SetToolTip(Me.chkOrdemLecionados, "Mostrar os módulos pela ordem em que são lecionados")
        Me.chkOrdemLecionados.Visible = False
        '
        'chkWord
        '
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(26, 126)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(229, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'chkExcel
        '
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(26, 150)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(229, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Formato Excel"
        '
        'chkValoresTempos
        '
        Me.chkValoresTempos.CustomTemplate = "TemporarioCheckBox"
        Me.chkValoresTempos.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkValoresTempos.ForeColor = System.Drawing.Color.Blue
        Me.chkValoresTempos.Location = New System.Drawing.Point(26, 99)
        Me.chkValoresTempos.Name = "chkValoresTempos"
        Me.chkValoresTempos.Size = New System.Drawing.Size(229, 24)
        Me.chkValoresTempos.TabIndex = 4
        Me.chkValoresTempos.Text = "Mostrar valores em tempos"
        '
        'JEscolherDadosP008
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(CType(System.Drawing.Color.Blue, System.Drawing.Color))
        Me.BorderStyle = CType(1, Gizmox.WebGUI.Forms.BorderStyle)
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(CType(3, Short))
        Me.Controls.Add(Me.chkValoresTempos)
        Me.Controls.Add(Me.chkOrdemLecionados)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkHorasANQ)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbModulos)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(275, 228)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbModulos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkHorasANQ As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkOrdemLecionados As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkValoresTempos As Gizmox.WebGUI.Forms.CheckBox
End Class
