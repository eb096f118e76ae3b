<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JOpcoesQuadrosEQAVET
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
        Me.cmbAnoLetivo = New Gizmox.WebGUI.Forms.ComboBox()
        Me.dtpLimite = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'cmbAnoLetivo
        '
        Me.cmbAnoLetivo.AllowDrag = False
        Me.cmbAnoLetivo.CustomTemplate = "TemporarioComboBox"
        Me.cmbAnoLetivo.FormattingEnabled = True
        Me.cmbAnoLetivo.Location = New System.Drawing.Point(9, 27)
        Me.cmbAnoLetivo.Name = "cmbAnoLetivo"
        Me.cmbAnoLetivo.Size = New System.Drawing.Size(180, 21)
        Me.cmbAnoLetivo.TabIndex = 1
        '
        'dtpLimite
        '
        Me.dtpLimite.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.dtpLimite.CustomFormat = ""
        Me.dtpLimite.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpLimite.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Short]
        Me.dtpLimite.Location = New System.Drawing.Point(9, 86)
        Me.dtpLimite.Name = "dtpLimite"
        Me.dtpLimite.Size = New System.Drawing.Size(180, 21)
        Me.dtpLimite.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Ano letivo de ingresso"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Data limite para percurso pós escola"
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtExcel_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(263, 236)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(26, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(9, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(280, 104)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Os dados do ficheiro que vai ser gerado são relativos à informação constante em s" & _
    "istema, pelo que não traduzem alterações feitas no menu, mesmo que estas tenham " & _
    "sido guardadas."
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'JOpcoesQuadrosEQAVET
        '
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtpLimite)
        Me.Controls.Add(Me.cmbAnoLetivo)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(298, 270)
        Me.Text = "Opções"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbAnoLetivo As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents dtpLimite As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
End Class
