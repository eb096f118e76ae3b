<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP078_2
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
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
        Me.CkbPDF = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.txtObservacoes = New Gizmox.WebGUI.Forms.TextBox()
        Me.chkDatasMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAssinaturaServicosAdministracaoEscolar = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(318, 169)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(23, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbPDF
        '
        Me.CkbPDF.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbPDF.Checked = True
        Me.CkbPDF.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbPDF.CustomTemplate = "TemporarioCheckBox"
        Me.CkbPDF.ForeColor = System.Drawing.Color.Blue
        Me.CkbPDF.Location = New System.Drawing.Point(8, 19)
        Me.CkbPDF.Name = "CkbPDF"
        Me.CkbPDF.Size = New System.Drawing.Size(98, 24)
        Me.CkbPDF.TabIndex = 3
        Me.CkbPDF.Text = "Formato PDF"
        '
        'CkbExcel
        '
        Me.CkbExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbExcel.CustomTemplate = "TemporarioCheckBox"
        Me.CkbExcel.ForeColor = System.Drawing.Color.Blue
        Me.CkbExcel.Location = New System.Drawing.Point(115, 19)
        Me.CkbExcel.Name = "CkbExcel"
        Me.CkbExcel.Size = New System.Drawing.Size(100, 24)
        Me.CkbExcel.TabIndex = 4
        Me.CkbExcel.Text = "Formato Excel"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(226, 19)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(101, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'Label1
        '
        Me.Label1.CustomTemplate = "TemporarioLegendas"
        Me.Label1.ForeColor = System.Drawing.Color.Blue
        Me.Label1.Location = New System.Drawing.Point(9, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(73, 18)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Observações"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.AllowDrag = False
        Me.txtObservacoes.Location = New System.Drawing.Point(10, 135)
        Me.txtObservacoes.MaxLength = 100
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtObservacoes.Size = New System.Drawing.Size(317, 21)
        Me.txtObservacoes.TabIndex = 0
        '
        'chkDatasMatricula
        '
        Me.chkDatasMatricula.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDatasMatricula.CustomTemplate = "TemporarioCheckBox"
        Me.chkDatasMatricula.ForeColor = System.Drawing.Color.Blue
        Me.chkDatasMatricula.Location = New System.Drawing.Point(9, 51)
        Me.chkDatasMatricula.Name = "chkDatasMatricula"
        Me.chkDatasMatricula.Size = New System.Drawing.Size(318, 24)
        Me.chkDatasMatricula.TabIndex = 4
        Me.chkDatasMatricula.Text = "Preencher Datas de Matricula"
        '
        'chkAssinaturaServicosAdministracaoEscolar
        '
        Me.chkAssinaturaServicosAdministracaoEscolar.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAssinaturaServicosAdministracaoEscolar.CustomTemplate = "TemporarioCheckBox"
        Me.chkAssinaturaServicosAdministracaoEscolar.ForeColor = System.Drawing.Color.Blue
        Me.chkAssinaturaServicosAdministracaoEscolar.Location = New System.Drawing.Point(8, 83)
        Me.chkAssinaturaServicosAdministracaoEscolar.Name = "chkAssinaturaServicosAdministracaoEscolar"
        Me.chkAssinaturaServicosAdministracaoEscolar.Size = New System.Drawing.Size(319, 24)
        Me.chkAssinaturaServicosAdministracaoEscolar.TabIndex = 5
        Me.chkAssinaturaServicosAdministracaoEscolar.Text = "Assinatura dos Serviços de Administração Escolar"
        '
        'JEscolherDadosP078_2
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkAssinaturaServicosAdministracaoEscolar)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkDatasMatricula)
        Me.Controls.Add(Me.txtObservacoes)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbExcel)
        Me.Controls.Add(Me.CkbPDF)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(347, 207)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbPDF As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtObservacoes As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents chkDatasMatricula As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAssinaturaServicosAdministracaoEscolar As Gizmox.WebGUI.Forms.CheckBox
End Class
