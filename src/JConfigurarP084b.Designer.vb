<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JConfigurarP084b
    Inherits InovarMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Gerenciador de Formulários do Windows
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Gerenciador de Formulários do Windows
    'Pode ser modificado usando o Gerenciador de Formulários do Windows.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbPAP = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkMediaCursoDecLei139 = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkLetraPreta = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkObs = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMedia = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkObsMatricula = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(215, 264)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 26)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbFCT
        '
        Me.CkbFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbFCT.Checked = True
        Me.CkbFCT.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbFCT.CustomTemplate = "TemporarioCheckBox"
        Me.CkbFCT.ForeColor = System.Drawing.Color.Blue
        Me.CkbFCT.Location = New System.Drawing.Point(9, 33)
        Me.CkbFCT.Name = "CkbFCT"
        Me.CkbFCT.Size = New System.Drawing.Size(214, 24)
        Me.CkbFCT.TabIndex = 3
        Me.CkbFCT.Text = "Imprimir FCT"
        '
        'CkbPAP
        '
        Me.CkbPAP.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbPAP.Checked = True
        Me.CkbPAP.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkbPAP.CustomTemplate = "TemporarioCheckBox"
        Me.CkbPAP.ForeColor = System.Drawing.Color.Blue
        Me.CkbPAP.Location = New System.Drawing.Point(9, 69)
        Me.CkbPAP.Name = "CkbPAP"
        Me.CkbPAP.Size = New System.Drawing.Size(214, 24)
        Me.CkbPAP.TabIndex = 4
        Me.CkbPAP.Text = "Imprimir PAP"
        '
        'chkMediaCursoDecLei139
        '
        Me.chkMediaCursoDecLei139.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMediaCursoDecLei139.CustomTemplate = "TemporarioCheckBox"
        Me.chkMediaCursoDecLei139.ForeColor = System.Drawing.Color.Blue
        Me.chkMediaCursoDecLei139.Location = New System.Drawing.Point(9, 225)
        Me.chkMediaCursoDecLei139.Name = "chkMediaCursoDecLei139"
        Me.chkMediaCursoDecLei139.Size = New System.Drawing.Size(214, 24)
        Me.chkMediaCursoDecLei139.TabIndex = 5
        Me.chkMediaCursoDecLei139.Text = "Média do curso (DL 139)"
        Me.ToolTip1.SetToolTip(Me.chkMediaCursoDecLei139, "Média do Curso sem a disciplina de Educação Física")
        '
        'chkLetraPreta
        '
        Me.chkLetraPreta.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkLetraPreta.CustomTemplate = "TemporarioCheckBox"
        Me.chkLetraPreta.ForeColor = System.Drawing.Color.Blue
        Me.chkLetraPreta.Location = New System.Drawing.Point(9, 195)
        Me.chkLetraPreta.Name = "chkLetraPreta"
        Me.chkLetraPreta.Size = New System.Drawing.Size(214, 24)
        Me.chkLetraPreta.TabIndex = 5
        Me.chkLetraPreta.Text = "Sem letras cinzentas"
        Me.ToolTip1.SetToolTip(Me.chkLetraPreta, "Todos os textos têm côr preta.")
        '
        'chkObs
        '
        Me.chkObs.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkObs.Checked = True
        Me.chkObs.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkObs.CustomTemplate = "TemporarioCheckBox"
        Me.chkObs.ForeColor = System.Drawing.Color.Blue
        Me.chkObs.Location = New System.Drawing.Point(9, 102)
        Me.chkObs.Name = "chkObs"
        Me.chkObs.Size = New System.Drawing.Size(214, 24)
        Me.chkObs.TabIndex = 4
        Me.chkObs.Text = "Imprimir observações (vazias)"
        '
        'chkMedia
        '
        Me.chkMedia.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMedia.Checked = True
        Me.chkMedia.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkMedia.CustomTemplate = "TemporarioCheckBox"
        Me.chkMedia.ForeColor = System.Drawing.Color.Blue
        Me.chkMedia.Location = New System.Drawing.Point(9, 165)
        Me.chkMedia.Name = "chkMedia"
        Me.chkMedia.Size = New System.Drawing.Size(214, 24)
        Me.chkMedia.TabIndex = 4
        Me.chkMedia.Text = "Imprimir média final"
        '
        'chkObsMatricula
        '
        Me.chkObsMatricula.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkObsMatricula.CustomTemplate = "TemporarioCheckBox"
        Me.chkObsMatricula.ForeColor = System.Drawing.Color.Blue
        Me.chkObsMatricula.Location = New System.Drawing.Point(9, 133)
        Me.chkObsMatricula.Name = "chkObsMatricula"
        Me.chkObsMatricula.Size = New System.Drawing.Size(214, 24)
        Me.chkObsMatricula.TabIndex = 4
        Me.chkObsMatricula.Text = "Imprimir observações (das matriculas)"
        '
        'JConfigurarP084b
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkObsMatricula)
        Me.Controls.Add(Me.chkLetraPreta)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkMediaCursoDecLei139)
        Me.Controls.Add(Me.chkMedia)
        Me.Controls.Add(Me.chkObs)
        Me.Controls.Add(Me.CkbPAP)
        Me.Controls.Add(Me.CkbFCT)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(247, 306)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbPAP As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkObs As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMedia As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMediaCursoDecLei139 As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkLetraPreta As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkObsMatricula As Gizmox.WebGUI.Forms.CheckBox
End Class
