<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP014f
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
        Me.DTPDataInicio = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.DTPDataFim = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkbModulosAnosAnteriores = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbInjustificadas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbTodas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkNotasPorEquivalencia = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkPeriodo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAverbamento = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasFinjDisc = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEscondeNome = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodosModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(45, 50)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(34, 23)
        Label1.TabIndex = 5
        Label1.Text = "De"
        '
        'Label2
        '
        Label2.CustomTemplate = "TemporarioLegendas"
        Label2.ForeColor = System.Drawing.Color.Blue
        Label2.Location = New System.Drawing.Point(45, 85)
        Label2.Name = "Label2"
        Label2.Size = New System.Drawing.Size(34, 23)
        Label2.TabIndex = 6
        Label2.Text = "Até"
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(255, 484)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.DTPDataInicio.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Custom]
        Me.DTPDataInicio.Location = New System.Drawing.Point(86, 46)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.DTPDataFim.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Custom]
        Me.DTPDataFim.Location = New System.Drawing.Point(86, 81)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkbModulosAnosAnteriores
        '
        Me.chkbModulosAnosAnteriores.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkbModulosAnosAnteriores.CustomTemplate = "TemporarioCheckBox"
        Me.chkbModulosAnosAnteriores.ForeColor = System.Drawing.Color.Blue
        Me.chkbModulosAnosAnteriores.Location = New System.Drawing.Point(13, 114)
        Me.chkbModulosAnosAnteriores.Name = "chkbModulosAnosAnteriores"
        Me.chkbModulosAnosAnteriores.Size = New System.Drawing.Size(265, 24)
        Me.chkbModulosAnosAnteriores.TabIndex = 3
        Me.chkbModulosAnosAnteriores.Text = "Só módulos anos anteriores"
        Me.ToolTip1.SetToolTip(Me.chkbModulosAnosAnteriores, "Mostrar Apenas Módulos de Anos Anteriores")
        '
        'CkbInjustificadas
        '
        Me.CkbInjustificadas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbInjustificadas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbInjustificadas.ForeColor = System.Drawing.Color.Blue
        Me.CkbInjustificadas.Location = New System.Drawing.Point(13, 228)
        Me.CkbInjustificadas.Name = "CkbInjustificadas"
        Me.CkbInjustificadas.Size = New System.Drawing.Size(265, 24)
        Me.CkbInjustificadas.TabIndex = 4
        Me.CkbInjustificadas.Text = "Só faltas injustificadas"
        '
        'CkbTodas
        '
        Me.CkbTodas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbTodas.CustomTemplate = "TemporarioCheckBox"
        Me.CkbTodas.ForeColor = System.Drawing.Color.Blue
        Me.CkbTodas.Location = New System.Drawing.Point(13, 196)
        Me.CkbTodas.Name = "CkbTodas"
        Me.CkbTodas.Size = New System.Drawing.Size(265, 24)
        Me.CkbTodas.TabIndex = 3
        Me.CkbTodas.Text = "Todas as faltas"
        '
        'chkNotasPorEquivalencia
        '
        Me.chkNotasPorEquivalencia.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotasPorEquivalencia.CustomTemplate = "TemporarioCheckBox"
        Me.chkNotasPorEquivalencia.ForeColor = System.Drawing.Color.Blue
        Me.chkNotasPorEquivalencia.Location = New System.Drawing.Point(13, 287)
        Me.chkNotasPorEquivalencia.Name = "chkNotasPorEquivalencia"
        Me.chkNotasPorEquivalencia.Size = New System.Drawing.Size(265, 24)
        Me.chkNotasPorEquivalencia.TabIndex = 4
        Me.chkNotasPorEquivalencia.Text = "Incluir notas por equivalência"
        '
        'chkPeriodo
        '
        Me.chkPeriodo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkPeriodo.CustomTemplate = "TemporarioCheckBox"
        Me.chkPeriodo.ForeColor = System.Drawing.Color.Blue
        Me.chkPeriodo.Location = New System.Drawing.Point(13, 314)
        Me.chkPeriodo.Name = "chkPeriodo"
        Me.chkPeriodo.Size = New System.Drawing.Size(265, 24)
        Me.chkPeriodo.TabIndex = 4
        Me.chkPeriodo.Text = "Imprimir indicação do período"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(14, 341)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(264, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkAverbamento
        '
        Me.chkAverbamento.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAverbamento.CustomTemplate = "TemporarioCheckBox"
        Me.chkAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.chkAverbamento.Location = New System.Drawing.Point(14, 394)
        Me.chkAverbamento.Name = "chkAverbamento"
        Me.chkAverbamento.Size = New System.Drawing.Size(264, 24)
        Me.chkAverbamento.TabIndex = 4
        Me.chkAverbamento.Text = "Imprimir averbamento"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(15, 368)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(263, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em Excel"
        '
        'chkFaltasFinjDisc
        '
        Me.chkFaltasFinjDisc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasFinjDisc.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasFinjDisc.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasFinjDisc.Location = New System.Drawing.Point(12, 257)
        Me.chkFaltasFinjDisc.Name = "chkFaltasFinjDisc"
        Me.chkFaltasFinjDisc.Size = New System.Drawing.Size(266, 24)
        Me.chkFaltasFinjDisc.TabIndex = 4
        Me.chkFaltasFinjDisc.Text = "Juntar faltas injustificadas com disciplinares"
        '
        'chkSemFaltas
        '
        Me.chkSemFaltas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSemFaltas.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemFaltas.ForeColor = System.Drawing.Color.Blue
        Me.chkSemFaltas.Location = New System.Drawing.Point(15, 167)
        Me.chkSemFaltas.Name = "chkSemFaltas"
        Me.chkSemFaltas.Size = New System.Drawing.Size(263, 24)
        Me.chkSemFaltas.TabIndex = 3
        Me.chkSemFaltas.Text = "Sem registo de faltas"
        '
        'chkFCT
        '
        Me.chkFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(15, 422)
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
        Me.chkEscondeNome.Location = New System.Drawing.Point(16, 449)
        Me.chkEscondeNome.Name = "chkEscondeNome"
        Me.chkEscondeNome.Size = New System.Drawing.Size(262, 24)
        Me.chkEscondeNome.TabIndex = 4
        Me.chkEscondeNome.Text = "Ocultar o nome dos alunos"
        '
        'chkTodosModulos
        '
        Me.chkTodosModulos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodosModulos.Checked = True
        Me.chkTodosModulos.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkTodosModulos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodosModulos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodosModulos.Location = New System.Drawing.Point(13, 139)
        Me.chkTodosModulos.Name = "chkTodosModulos"
        Me.chkTodosModulos.Size = New System.Drawing.Size(265, 24)
        Me.chkTodosModulos.TabIndex = 3
        Me.chkTodosModulos.Text = "Módulos de todos os anos letivos"
        Me.ToolTip1.SetToolTip(Me.chkTodosModulos, "Incluir módulos de todos os anos letivos (por exemplo módulos feitos em época de r" &
        "ecuperação)")
        '
        'JEscolherDadosP014f
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkTodosModulos)
        Me.Controls.Add(Me.chkEscondeNome)
        Me.Controls.Add(Me.chkFCT)
        Me.Controls.Add(Me.chkSemFaltas)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkFaltasFinjDisc)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkAverbamento)
        Me.Controls.Add(Me.chkbModulosAnosAnteriores)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.chkPeriodo)
        Me.Controls.Add(Me.chkNotasPorEquivalencia)
        Me.Controls.Add(Me.CkbTodas)
        Me.Controls.Add(Me.CkbInjustificadas)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(287, 516)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkbInjustificadas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbTodas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNotasPorEquivalencia As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkPeriodo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkbModulosAnosAnteriores As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAverbamento As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasFinjDisc As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemFaltas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEscondeNome As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodosModulos As Gizmox.WebGUI.Forms.CheckBox
End Class
