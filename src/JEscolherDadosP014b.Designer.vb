<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP014b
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
        Me.CkbTodas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbInjustificadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkAnoActual = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodosAnos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNotasPorEquivalencia = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAverbamento = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasInjDisc = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasAnoLetivo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkModulosFinaisNaoAvaliados = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEscondeNome = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(297, 453)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkbTodas
        '
        Me.CkbTodas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbTodas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodas.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodas.Location = New System.Drawing.Point(36, 42)
        Me.CkbTodas.Name = "CkbTodas"
        Me.CkbTodas.Size = New System.Drawing.Size(261, 24)
        Me.CkbTodas.TabIndex = 3
        Me.CkbTodas.Text = "Todas as faltas"
        '
        'CkbInjustificadas
        '
        Me.CkbInjustificadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbInjustificadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbInjustificadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbInjustificadas.Location = New System.Drawing.Point(36, 77)
        Me.CkbInjustificadas.Name = "CkbInjustificadas"
        Me.CkbInjustificadas.Size = New System.Drawing.Size(261, 24)
        Me.CkbInjustificadas.TabIndex = 4
        Me.CkbInjustificadas.Text = "Só faltas injustificadas"
        '
        'chkAnoActual
        '
        Me.chkAnoActual.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAnoActual.CustomTemplate = "TemporarioCheckBox"
        Me.chkAnoActual.ForeColor = System.Drawing.Color.Blue
        Me.chkAnoActual.Location = New System.Drawing.Point(35, 209)
        Me.chkAnoActual.Name = "chkAnoActual"
        Me.chkAnoActual.Size = New System.Drawing.Size(262, 24)
        Me.chkAnoActual.TabIndex = 4
        Me.chkAnoActual.Text = "Alunos da turma do corrente ano letivo"
        '
        'chkTodosAnos
        '
        Me.chkTodosAnos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodosAnos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodosAnos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodosAnos.Location = New System.Drawing.Point(36, 178)
        Me.chkTodosAnos.Name = "chkTodosAnos"
        Me.chkTodosAnos.Size = New System.Drawing.Size(261, 24)
        Me.chkTodosAnos.TabIndex = 3
        Me.chkTodosAnos.Text = "Alunos das turmas de todos os anos letivos"
        '
        'chkNotasPorEquivalencia
        '
        Me.chkNotasPorEquivalencia.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotasPorEquivalencia.CustomTemplate = "TemporarioCheckBox"
        Me.chkNotasPorEquivalencia.ForeColor = System.Drawing.Color.Blue
        Me.chkNotasPorEquivalencia.Location = New System.Drawing.Point(35, 239)
        Me.chkNotasPorEquivalencia.Name = "chkNotasPorEquivalencia"
        Me.chkNotasPorEquivalencia.Size = New System.Drawing.Size(262, 24)
        Me.chkNotasPorEquivalencia.TabIndex = 4
        Me.chkNotasPorEquivalencia.Text = "Incluir notas por equivalência"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(35, 271)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(262, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkAverbamento
        '
        Me.chkAverbamento.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAverbamento.CustomTemplate = "TemporarioCheckBox"
        Me.chkAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.chkAverbamento.Location = New System.Drawing.Point(35, 328)
        Me.chkAverbamento.Name = "chkAverbamento"
        Me.chkAverbamento.Size = New System.Drawing.Size(262, 24)
        Me.chkAverbamento.TabIndex = 4
        Me.chkAverbamento.Text = "Imprimir averbamento"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(35, 298)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(262, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkFaltasInjDisc
        '
        Me.chkFaltasInjDisc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasInjDisc.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasInjDisc.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasInjDisc.Location = New System.Drawing.Point(36, 109)
        Me.chkFaltasInjDisc.Name = "chkFaltasInjDisc"
        Me.chkFaltasInjDisc.Size = New System.Drawing.Size(261, 24)
        Me.chkFaltasInjDisc.TabIndex = 4
        Me.chkFaltasInjDisc.Text = "Juntar faltas injustificadas com disciplinares"
        '
        'chkFaltasAnoLetivo
        '
        Me.chkFaltasAnoLetivo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasAnoLetivo.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasAnoLetivo.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasAnoLetivo.Location = New System.Drawing.Point(36, 143)
        Me.chkFaltasAnoLetivo.Name = "chkFaltasAnoLetivo"
        Me.chkFaltasAnoLetivo.Size = New System.Drawing.Size(261, 24)
        Me.chkFaltasAnoLetivo.TabIndex = 4
        Me.chkFaltasAnoLetivo.Text = "Apenas faltas do ano letivo"
        '
        'chkModulosFinaisNaoAvaliados
        '
        Me.chkModulosFinaisNaoAvaliados.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkModulosFinaisNaoAvaliados.CustomTemplate = "TemporarioCheckBox"
        Me.chkModulosFinaisNaoAvaliados.ForeColor = System.Drawing.Color.Blue
        Me.chkModulosFinaisNaoAvaliados.Location = New System.Drawing.Point(35, 356)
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
        Me.chkSemFaltas.Location = New System.Drawing.Point(38, 13)
        Me.chkSemFaltas.Name = "chkSemFaltas"
        Me.chkSemFaltas.Size = New System.Drawing.Size(259, 24)
        Me.chkSemFaltas.TabIndex = 3
        Me.chkSemFaltas.Text = "Sem registo de faltas"
        '
        'chkFCT
        '
        Me.chkFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(34, 383)
        Me.chkFCT.Name = "chkFCT"
        Me.chkFCT.Size = New System.Drawing.Size(263, 24)
        Me.chkFCT.TabIndex = 4
        Me.chkFCT.Text = "Incluir notas FCT (só UFCD)"
        '
        'chkEscondeNome
        '
        Me.chkEscondeNome.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEscondeNome.CustomTemplate = "TemporarioCheckBox"
        Me.chkEscondeNome.ForeColor = System.Drawing.Color.Blue
        Me.chkEscondeNome.Location = New System.Drawing.Point(35, 410)
        Me.chkEscondeNome.Name = "chkEscondeNome"
        Me.chkEscondeNome.Size = New System.Drawing.Size(262, 24)
        Me.chkEscondeNome.TabIndex = 4
        Me.chkEscondeNome.Text = "Ocultar o nome dos alunos"
        '
        'JEscolherDadosP014b
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkEscondeNome)
        Me.Controls.Add(Me.chkFCT)
        Me.Controls.Add(Me.chkSemFaltas)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkModulosFinaisNaoAvaliados)
        Me.Controls.Add(Me.chkFaltasAnoLetivo)
        Me.Controls.Add(Me.chkFaltasInjDisc)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkAverbamento)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkNotasPorEquivalencia)
        Me.Controls.Add(Me.chkTodosAnos)
        Me.Controls.Add(Me.chkAnoActual)
        Me.Controls.Add(Me.CkbInjustificadas)
        Me.Controls.Add(Me.CkbTodas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(331, 495)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbTodas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbInjustificadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkAnoActual As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodosAnos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNotasPorEquivalencia As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAverbamento As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasInjDisc As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasAnoLetivo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkModulosFinaisNaoAvaliados As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemFaltas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEscondeNome As Gizmox.WebGUI.Forms.CheckBox
End Class
