<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherTipoFaltas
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

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbTodas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbInjustificadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAverbamento As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasInjDisci As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkModulosFinaisNaoAvaliados As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemFaltas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNotasNoPeriodo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents cmbMomentos As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents chkEscondeNome As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkImprimirLinhasAlternadas As Gizmox.WebGUI.Forms.CheckBox

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbTodas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbInjustificadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAverbamento = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasInjDisci = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkModulosFinaisNaoAvaliados = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNotasNoPeriodo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cmbMomentos = New Gizmox.WebGUI.Forms.ComboBox()
        Me.chkEscondeNome = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkImprimirLinhasAlternadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(262, 379)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(23, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbTodas
        '
        Me.CkbTodas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbTodas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodas.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodas.Location = New System.Drawing.Point(11, 73)
        Me.CkbTodas.Name = "CkbTodas"
        Me.CkbTodas.Size = New System.Drawing.Size(263, 24)
        Me.CkbTodas.TabIndex = 3
        Me.CkbTodas.Text = "Todas as faltas"
        '
        'CkbInjustificadas
        '
        Me.CkbInjustificadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbInjustificadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbInjustificadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbInjustificadas.Location = New System.Drawing.Point(11, 103)
        Me.CkbInjustificadas.Name = "CkbInjustificadas"
        Me.CkbInjustificadas.Size = New System.Drawing.Size(263, 24)
        Me.CkbInjustificadas.TabIndex = 4
        Me.CkbInjustificadas.Text = "Só faltas injustificadas"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(11, 157)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(263, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkAverbamento
        '
        Me.chkAverbamento.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAverbamento.CustomTemplate = "TemporarioCheckBox"
        Me.chkAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.chkAverbamento.Location = New System.Drawing.Point(11, 234)
        Me.chkAverbamento.Name = "chkAverbamento"
        Me.chkAverbamento.Size = New System.Drawing.Size(263, 24)
        Me.chkAverbamento.TabIndex = 4
        Me.chkAverbamento.Text = "Imprimir averbamento"
        Me.chkAverbamento.Visible = False
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(11, 182)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(263, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkFCT
        '
        Me.chkFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(11, 208)
        Me.chkFCT.Name = "chkFCT"
        Me.chkFCT.Size = New System.Drawing.Size(263, 24)
        Me.chkFCT.TabIndex = 4
        Me.chkFCT.Text = "Incluir notas FCT (só UFCD)"
        Me.chkFCT.Visible = False
        '
        'chkFaltasInjDisci
        '
        Me.chkFaltasInjDisci.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasInjDisci.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasInjDisci.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasInjDisci.Location = New System.Drawing.Point(11, 132)
        Me.chkFaltasInjDisci.Name = "chkFaltasInjDisci"
        Me.chkFaltasInjDisci.Size = New System.Drawing.Size(263, 24)
        Me.chkFaltasInjDisci.TabIndex = 4
        Me.chkFaltasInjDisci.Text = "Juntar faltas injustificadas com disciplinares"
        '
        'chkModulosFinaisNaoAvaliados
        '
        Me.chkModulosFinaisNaoAvaliados.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkModulosFinaisNaoAvaliados.CustomTemplate = "TemporarioCheckBox"
        Me.chkModulosFinaisNaoAvaliados.ForeColor = System.Drawing.Color.Blue
        Me.chkModulosFinaisNaoAvaliados.Location = New System.Drawing.Point(12, 261)
        Me.chkModulosFinaisNaoAvaliados.Name = "chkModulosFinaisNaoAvaliados"
        Me.chkModulosFinaisNaoAvaliados.Size = New System.Drawing.Size(262, 24)
        Me.chkModulosFinaisNaoAvaliados.TabIndex = 4
        Me.chkModulosFinaisNaoAvaliados.Text = "Imprimir módulos finalizados mesmo sem notas"
        '
        'chkSemFaltas
        '
        Me.chkSemFaltas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSemFaltas.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemFaltas.ForeColor = System.Drawing.Color.Blue
        Me.chkSemFaltas.Location = New System.Drawing.Point(11, 43)
        Me.chkSemFaltas.Name = "chkSemFaltas"
        Me.chkSemFaltas.Size = New System.Drawing.Size(263, 24)
        Me.chkSemFaltas.TabIndex = 3
        Me.chkSemFaltas.Text = "Sem registo de faltas"
        '
        'chkNotasNoPeriodo
        '
        Me.chkNotasNoPeriodo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotasNoPeriodo.CustomTemplate = "TemporarioCheckBox"
        Me.chkNotasNoPeriodo.ForeColor = System.Drawing.Color.Blue
        Me.chkNotasNoPeriodo.Location = New System.Drawing.Point(12, 290)
        Me.chkNotasNoPeriodo.Name = "chkNotasNoPeriodo"
        Me.chkNotasNoPeriodo.Size = New System.Drawing.Size(262, 24)
        Me.chkNotasNoPeriodo.TabIndex = 4
        Me.chkNotasNoPeriodo.Text = "Imprimir Apenas notas no Periodo"
        '
        'cmbMomentos
        '
        Me.cmbMomentos.AllowDrag = False
        Me.cmbMomentos.CustomTemplate = "TemporarioComboBox"
        Me.cmbMomentos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbMomentos.FormattingEnabled = True
        Me.cmbMomentos.Location = New System.Drawing.Point(12, 9)
        Me.cmbMomentos.Name = "cmbMomentos"
        Me.cmbMomentos.Size = New System.Drawing.Size(262, 21)
        Me.cmbMomentos.TabIndex = 0
        Me.cmbMomentos.Visible = False
        '
        'chkEscondeNome
        '
        Me.chkEscondeNome.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEscondeNome.CustomTemplate = "TemporarioCheckBox"
        Me.chkEscondeNome.ForeColor = System.Drawing.Color.Blue
        Me.chkEscondeNome.Location = New System.Drawing.Point(12, 318)
        Me.chkEscondeNome.Name = "chkEscondeNome"
        Me.chkEscondeNome.Size = New System.Drawing.Size(262, 24)
        Me.chkEscondeNome.TabIndex = 4
        Me.chkEscondeNome.Text = "Ocultar o nome dos alunos"
        '
        'chkImprimirLinhasAlternadas
        '
        Me.chkImprimirLinhasAlternadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkImprimirLinhasAlternadas.CustomTemplate = "TemporarioCheckBox"
        Me.chkImprimirLinhasAlternadas.ForeColor = System.Drawing.Color.Blue
        Me.chkImprimirLinhasAlternadas.Location = New System.Drawing.Point(12, 347)
        Me.chkImprimirLinhasAlternadas.Name = "chkImprimirLinhasAlternadas"
        Me.chkImprimirLinhasAlternadas.Size = New System.Drawing.Size(262, 24)
        Me.chkImprimirLinhasAlternadas.TabIndex = 4
        Me.chkImprimirLinhasAlternadas.Text = "Imprimir com linhas alternadas"
        '
        'JEscolherTipoFaltas
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkImprimirLinhasAlternadas)
        Me.Controls.Add(Me.chkEscondeNome)
        Me.Controls.Add(Me.cmbMomentos)
        Me.Controls.Add(Me.chkNotasNoPeriodo)
        Me.Controls.Add(Me.chkSemFaltas)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkModulosFinaisNaoAvaliados)
        Me.Controls.Add(Me.chkFaltasInjDisci)
        Me.Controls.Add(Me.chkFCT)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkAverbamento)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbInjustificadas)
        Me.Controls.Add(Me.CkbTodas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(294, 413)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
End Class
