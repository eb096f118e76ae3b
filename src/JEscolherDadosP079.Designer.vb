<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP079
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
    Me.DTPData = New Gizmox.WebGUI.Forms.DateTimePicker()
    Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
    Me.chkDiscModuloSeleccionado = New Gizmox.WebGUI.Forms.CheckBox()
    Me.chkTodosModulosDiciplina = New Gizmox.WebGUI.Forms.CheckBox()
    Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox()
    Me.chkDia = New Gizmox.WebGUI.Forms.CheckBox()
    Me.cmbTurma = New Gizmox.WebGUI.Forms.ComboBox()
    Me.lbTurma = New Gizmox.WebGUI.Forms.Label()
    Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
    Me.SuspendLayout()
    '
    'BtImprimir
    '
    Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
    Me.BtImprimir.BackColor = System.Drawing.Color.White
    Me.BtImprimir.CustomTemplate = "BtImprime_Style"
    Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
    Me.BtImprimir.Location = New System.Drawing.Point(257, 209)
    Me.BtImprimir.Name = "BtImprimir"
    Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
    Me.BtImprimir.TabIndex = 0
    Me.BtImprimir.Text = "I"
    Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
    '
    'DTPData
    '
    Me.DTPData.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
    Me.DTPData.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
    Me.DTPData.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
    Me.DTPData.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.Default
    Me.DTPData.CustomFormat = "dd-MM-yyyy"
    Me.DTPData.CustomStyle = "dd-mm-yy"
    Me.DTPData.CustomTemplate = "TemporarioComboBox"
    Me.DTPData.ForeColor = System.Drawing.Color.DimGray
    Me.DTPData.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.Custom
    Me.DTPData.Location = New System.Drawing.Point(134, 140)
    Me.DTPData.Name = "DTPData"
    Me.DTPData.Size = New System.Drawing.Size(128, 20)
    Me.DTPData.TabIndex = 3
    Me.DTPData.Visible = False
    '
    'chkDiscModuloSeleccionado
    '
    Me.chkDiscModuloSeleccionado.CustomTemplate = "TemporarioCheckBox"
    Me.chkDiscModuloSeleccionado.ForeColor = System.Drawing.Color.Blue
    Me.chkDiscModuloSeleccionado.Location = New System.Drawing.Point(27, 49)
    Me.chkDiscModuloSeleccionado.Name = "chkDiscModuloSeleccionado"
    Me.chkDiscModuloSeleccionado.Size = New System.Drawing.Size(209, 24)
    Me.chkDiscModuloSeleccionado.TabIndex = 3
    Me.chkDiscModuloSeleccionado.Text = "Disciplina / Módulo Selecionado"
    '
    'chkTodosModulosDiciplina
    '
    Me.chkTodosModulosDiciplina.CustomTemplate = "TemporarioCheckBox"
    Me.chkTodosModulosDiciplina.ForeColor = System.Drawing.Color.Blue
    Me.chkTodosModulosDiciplina.Location = New System.Drawing.Point(27, 79)
    Me.chkTodosModulosDiciplina.Name = "chkTodosModulosDiciplina"
    Me.chkTodosModulosDiciplina.Size = New System.Drawing.Size(238, 24)
    Me.chkTodosModulosDiciplina.TabIndex = 3
    Me.chkTodosModulosDiciplina.Text = "Todos os Módulos da Disciplina Selecionada"
    '
    'chkTodos
    '
    Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
    Me.chkTodos.ForeColor = System.Drawing.Color.Blue
    Me.chkTodos.Location = New System.Drawing.Point(27, 109)
    Me.chkTodos.Name = "chkTodos"
    Me.chkTodos.Size = New System.Drawing.Size(238, 24)
    Me.chkTodos.TabIndex = 3
    Me.chkTodos.Text = "Todos os Módulos de todas as Disciplinas"
    '
    'chkDia
    '
    Me.chkDia.CustomTemplate = "TemporarioCheckBox"
    Me.chkDia.ForeColor = System.Drawing.Color.Blue
    Me.chkDia.Location = New System.Drawing.Point(27, 138)
    Me.chkDia.Name = "chkDia"
    Me.chkDia.Size = New System.Drawing.Size(107, 24)
    Me.chkDia.TabIndex = 3
    Me.chkDia.Text = "Selecionar Dia"
    '
    'cmbTurma
    '
    Me.cmbTurma.BackColor = System.Drawing.Color.White
    Me.cmbTurma.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
    Me.cmbTurma.CustomTemplate = "TemporarioComboBox"
    Me.cmbTurma.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
    Me.cmbTurma.ForeColor = System.Drawing.Color.DimGray
    Me.cmbTurma.Location = New System.Drawing.Point(77, 14)
    Me.cmbTurma.Name = "cmbTurma"
    Me.cmbTurma.Size = New System.Drawing.Size(130, 21)
    Me.cmbTurma.TabIndex = 6
    '
    'lbTurma
    '
    Me.lbTurma.CustomTemplate = "TemporarioLegendasLeft"
    Me.lbTurma.ForeColor = System.Drawing.Color.Blue
    Me.lbTurma.Location = New System.Drawing.Point(24, 13)
    Me.lbTurma.Name = "lbTurma"
    Me.lbTurma.Size = New System.Drawing.Size(43, 23)
    Me.lbTurma.TabIndex = 5
    Me.lbTurma.Text = "Turma"
    Me.lbTurma.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'chkWord
    '
    Me.chkWord.CustomTemplate = "TemporarioCheckBox"
    Me.chkWord.ForeColor = System.Drawing.Color.Blue
    Me.chkWord.Location = New System.Drawing.Point(27, 166)
    Me.chkWord.Name = "chkWord"
    Me.chkWord.Size = New System.Drawing.Size(149, 24)
    Me.chkWord.TabIndex = 3
    Me.chkWord.Text = "Imprimir em Word"
    '
    'JEscolherDadosP079
    '
    Me.BackColor = System.Drawing.Color.LightSteelBlue
    Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
    Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
    Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
    Me.Controls.Add(Me.BtImprimir)
    Me.Controls.Add(Me.chkWord)
    Me.Controls.Add(Me.lbTurma)
    Me.Controls.Add(Me.cmbTurma)
    Me.Controls.Add(Me.chkDia)
    Me.Controls.Add(Me.chkTodos)
    Me.Controls.Add(Me.chkTodosModulosDiciplina)
    Me.Controls.Add(Me.chkDiscModuloSeleccionado)
    Me.Controls.Add(Me.DTPData)
    Me.CustomTemplate = "PopUpMove"
    Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
    Me.Size = New System.Drawing.Size(282, 235)
    Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
    Me.ResumeLayout(False)

  End Sub

  Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
  Friend WithEvents DTPData As Gizmox.WebGUI.Forms.DateTimePicker
  Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
  Friend WithEvents chkDiscModuloSeleccionado As Gizmox.WebGUI.Forms.CheckBox
  Friend WithEvents chkTodosModulosDiciplina As Gizmox.WebGUI.Forms.CheckBox
  Friend WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
  Friend WithEvents chkDia As Gizmox.WebGUI.Forms.CheckBox
  Friend WithEvents cmbTurma As Gizmox.WebGUI.Forms.ComboBox
  Friend WithEvents lbTurma As Gizmox.WebGUI.Forms.Label
  Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
End Class
