<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP014d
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
        Me.chkNotasNoIntervalo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbFaltasDiscplinares = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkAverbamento = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFaltasFInjDisc = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkSemFaltas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkFCT = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkEscondeNome = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Dim Label2 As Gizmox.WebGUI.Forms.Label = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout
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
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(283, 336)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'DTPDataInicio
        '
        Me.DTPDataInicio.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataInicio.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dashed
        Me.DTPDataInicio.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataInicio.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataInicio.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataInicio.CustomStyle = "dd-mm-yy"
        Me.DTPDataInicio.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataInicio.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataInicio.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataInicio.Location = New System.Drawing.Point(86, 46)
        Me.DTPDataInicio.Name = "DTPDataInicio"
        Me.DTPDataInicio.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataInicio.TabIndex = 3
        '
        'DTPDataFim
        '
        Me.DTPDataFim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.DTPDataFim.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dashed
        Me.DTPDataFim.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.DTPDataFim.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
        Me.DTPDataFim.CustomFormat = "dd-MM-yyyy"
        Me.DTPDataFim.CustomStyle = "dd-mm-yy"
        Me.DTPDataFim.CustomTemplate = "TemporarioDateTimePicker"
        Me.DTPDataFim.ForeColor = System.Drawing.Color.DimGray
        Me.DTPDataFim.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
        Me.DTPDataFim.Location = New System.Drawing.Point(86, 81)
        Me.DTPDataFim.Name = "DTPDataFim"
        Me.DTPDataFim.Size = New System.Drawing.Size(128, 20)
        Me.DTPDataFim.TabIndex = 4
        '
        'chkNotasNoIntervalo
        '
        Me.chkNotasNoIntervalo.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkNotasNoIntervalo.CustomTemplate = "TemporarioCheckBox"
        Me.chkNotasNoIntervalo.ForeColor = System.Drawing.Color.Blue
        Me.chkNotasNoIntervalo.Location = New System.Drawing.Point(27, 201)
        Me.chkNotasNoIntervalo.Name = "chkNotasNoIntervalo"
        Me.chkNotasNoIntervalo.Size = New System.Drawing.Size(245, 24)
        Me.chkNotasNoIntervalo.TabIndex = 4
        Me.chkNotasNoIntervalo.Text = "Apenas notas no intervalo"
        Me.ToolTip1.SetToolTip(Me.chkNotasNoIntervalo, "Imprimir apenas as notas incluidas no intervalo de datas")
        '
        'CkbFaltasDiscplinares
        '
        Me.CkbFaltasDiscplinares.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbFaltasDiscplinares.CustomTemplate = "TemporarioCheckBox"
        Me.CkbFaltasDiscplinares.ForeColor = System.Drawing.Color.Blue
        Me.CkbFaltasDiscplinares.Location = New System.Drawing.Point(27, 147)
        Me.CkbFaltasDiscplinares.Name = "CkbFaltasDiscplinares"
        Me.CkbFaltasDiscplinares.Size = New System.Drawing.Size(245, 24)
        Me.CkbFaltasDiscplinares.TabIndex = 3
        Me.CkbFaltasDiscplinares.Text = "Juntar f. disciplinares com f. justificadas"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(27, 227)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(245, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Imprimir em Word"
        '
        'chkAverbamento
        '
        Me.chkAverbamento.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkAverbamento.CustomTemplate = "TemporarioCheckBox"
        Me.chkAverbamento.ForeColor = System.Drawing.Color.Blue
        Me.chkAverbamento.Location = New System.Drawing.Point(27, 253)
        Me.chkAverbamento.Name = "chkAverbamento"
        Me.chkAverbamento.Size = New System.Drawing.Size(245, 24)
        Me.chkAverbamento.TabIndex = 4
        Me.chkAverbamento.Text = "Imprimir averbamento"
        '
        'chkFaltasFInjDisc
        '
        Me.chkFaltasFInjDisc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFaltasFInjDisc.CustomTemplate = "TemporarioCheckBox"
        Me.chkFaltasFInjDisc.ForeColor = System.Drawing.Color.Blue
        Me.chkFaltasFInjDisc.Location = New System.Drawing.Point(27, 174)
        Me.chkFaltasFInjDisc.Name = "chkFaltasFInjDisc"
        Me.chkFaltasFInjDisc.Size = New System.Drawing.Size(245, 24)
        Me.chkFaltasFInjDisc.TabIndex = 3
        Me.chkFaltasFInjDisc.Text = "Juntar f. disciplinares com f. injustificadas"
        '
        'chkSemFaltas
        '
        Me.chkSemFaltas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkSemFaltas.CustomTemplate = "TemporarioCheckBox"
        Me.chkSemFaltas.ForeColor = System.Drawing.Color.Blue
        Me.chkSemFaltas.Location = New System.Drawing.Point(27, 118)
        Me.chkSemFaltas.Name = "chkSemFaltas"
        Me.chkSemFaltas.Size = New System.Drawing.Size(245, 24)
        Me.chkSemFaltas.TabIndex = 3
        Me.chkSemFaltas.Text = "Sem registo de faltas"
        '
        'chkFCT
        '
        Me.chkFCT.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkFCT.CustomTemplate = "TemporarioCheckBox"
        Me.chkFCT.ForeColor = System.Drawing.Color.Blue
        Me.chkFCT.Location = New System.Drawing.Point(27, 282)
        Me.chkFCT.Name = "chkFCT"
        Me.chkFCT.Size = New System.Drawing.Size(245, 24)
        Me.chkFCT.TabIndex = 4
        Me.chkFCT.Text = "Incluir notas FCT (só UFCD)"
        '
        'chkEscondeNome
        '
        Me.chkEscondeNome.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkEscondeNome.CustomTemplate = "TemporarioCheckBox"
        Me.chkEscondeNome.ForeColor = System.Drawing.Color.Blue
        Me.chkEscondeNome.Location = New System.Drawing.Point(27, 310)
        Me.chkEscondeNome.Name = "chkEscondeNome"
        Me.chkEscondeNome.Size = New System.Drawing.Size(245, 24)
        Me.chkEscondeNome.TabIndex = 4
        Me.chkEscondeNome.Text = "Ocultar o nome dos alunos"
        '
        'JEscolherDadosP014d
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dashed
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkEscondeNome)
        Me.Controls.Add(Me.chkFCT)
        Me.Controls.Add(Me.chkSemFaltas)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkFaltasFInjDisc)
        Me.Controls.Add(Me.chkNotasNoIntervalo)
        Me.Controls.Add(Me.chkAverbamento)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbFaltasDiscplinares)
        Me.Controls.Add(Label2)
        Me.Controls.Add(Label1)
        Me.Controls.Add(Me.DTPDataFim)
        Me.Controls.Add(Me.DTPDataInicio)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(311, 366)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents DTPDataInicio As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents DTPDataFim As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkbFaltasDiscplinares As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkAverbamento As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkNotasNoIntervalo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFaltasFInjDisc As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkSemFaltas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkFCT As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkEscondeNome As Gizmox.WebGUI.Forms.CheckBox
End Class
