<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP058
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
        Me.CkbProtocoloseleccionado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkPrimOutorgEmpresa = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkPaginacaoSeguraFrenteVerso = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right),Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(274, 153)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 27)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbProtocoloseleccionado
        '
        Me.CkbProtocoloseleccionado.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbProtocoloseleccionado.CustomTemplate = "TemporarioCheckBox"
        Me.CkbProtocoloseleccionado.ForeColor = System.Drawing.Color.Blue
        Me.CkbProtocoloseleccionado.Location = New System.Drawing.Point(14, 24)
        Me.CkbProtocoloseleccionado.Name = "CkbProtocoloseleccionado"
        Me.CkbProtocoloseleccionado.Size = New System.Drawing.Size(281, 24)
        Me.CkbProtocoloseleccionado.TabIndex = 3
        Me.CkbProtocoloseleccionado.Text = "Protocolo selecionado"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(14, 52)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(281, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkPrimOutorgEmpresa
        '
        Me.chkPrimOutorgEmpresa.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPrimOutorgEmpresa.Checked = true
        Me.chkPrimOutorgEmpresa.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkPrimOutorgEmpresa.CustomTemplate = "TemporarioCheckBox"
        Me.chkPrimOutorgEmpresa.ForeColor = System.Drawing.Color.Blue
        Me.chkPrimOutorgEmpresa.Location = New System.Drawing.Point(14, 82)
        Me.chkPrimOutorgEmpresa.Name = "chkPrimOutorgEmpresa"
        Me.chkPrimOutorgEmpresa.Size = New System.Drawing.Size(281, 24)
        Me.chkPrimOutorgEmpresa.TabIndex = 4
        Me.chkPrimOutorgEmpresa.Text = "Primeiro outorgante (Empresa)"
        '
        'chkPaginacaoSeguraFrenteVerso
        '
        Me.chkPaginacaoSeguraFrenteVerso.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPaginacaoSeguraFrenteVerso.CustomTemplate = "TemporarioCheckBox"
        Me.chkPaginacaoSeguraFrenteVerso.ForeColor = System.Drawing.Color.Blue
        Me.chkPaginacaoSeguraFrenteVerso.Location = New System.Drawing.Point(14, 111)
        Me.chkPaginacaoSeguraFrenteVerso.Name = "chkPaginacaoSeguraFrenteVerso"
        Me.chkPaginacaoSeguraFrenteVerso.Size = New System.Drawing.Size(281, 24)
        Me.chkPaginacaoSeguraFrenteVerso.TabIndex = 4
        Me.chkPaginacaoSeguraFrenteVerso.Text = "Paginação segura para frente/verso (apenas pdf)"
        '
        'JEscolherDadosP058
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkPaginacaoSeguraFrenteVerso)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkPrimOutorgEmpresa)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbProtocoloseleccionado)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(308, 189)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbProtocoloseleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkPrimOutorgEmpresa As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkPaginacaoSeguraFrenteVerso As Gizmox.WebGUI.Forms.CheckBox
End Class
