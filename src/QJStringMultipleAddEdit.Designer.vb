<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QJStringMultipleAddEdit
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
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.dtpData = New Gizmox.WebGUI.Forms.DateTimePicker()
        Me.txtValor = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnOK = New Gizmox.WebGUI.Forms.Button()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(9, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Data:"
        '
        'dtpData
        '
        Me.dtpData.CalendarFirstDayOfWeek = Gizmox.WebGUI.Forms.Day.[Default]
        Me.dtpData.CustomFormat = "dd-MM-yyyy"
        Me.dtpData.CustomTemplate = "TemporarioDateTimePicker"
        Me.dtpData.Format = Gizmox.WebGUI.Forms.DateTimePickerFormat.[Short]
        Me.dtpData.Location = New System.Drawing.Point(43, 9)
        Me.dtpData.Name = "dtpData"
        Me.dtpData.Size = New System.Drawing.Size(85, 21)
        Me.dtpData.TabIndex = 1
        '
        'txtValor
        '
        Me.txtValor.AllowDrag = False
        Me.txtValor.Location = New System.Drawing.Point(12, 53)
        Me.txtValor.Multiline = True
        Me.txtValor.Name = "txtValor"
        Me.txtValor.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtValor.Size = New System.Drawing.Size(487, 220)
        Me.txtValor.TabIndex = 2
        '
        'btnOK
        '
        Me.btnOK.CustomStyle = "F"
        Me.btnOK.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.btnOK.Location = New System.Drawing.Point(424, 283)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "Confirmar"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(9, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Registo:"
        '
        'QJStringMultipleAddEdit
        '
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.txtValor)
        Me.Controls.Add(Me.dtpData)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(511, 316)
        Me.Text = "Adicionar registo"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents dtpData As Gizmox.WebGUI.Forms.DateTimePicker
    Friend WithEvents txtValor As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents btnOK As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
End Class
