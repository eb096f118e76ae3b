<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JInsereIntervaloData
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
        Me.calendar1 = New Gizmox.WebGUI.Forms.MonthCalendar()
        Me.txtData1 = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.btnHoje1 = New Gizmox.WebGUI.Forms.Button()
        Me.btnHoje2 = New Gizmox.WebGUI.Forms.Button()
        Me.calendar2 = New Gizmox.WebGUI.Forms.MonthCalendar()
        Me.txtData2 = New Gizmox.WebGUI.Forms.MaskedTextBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.btSelect = New Gizmox.WebGUI.Forms.Button()
        Me.btAllYear = New Gizmox.WebGUI.Forms.Button()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'calendar1
        '
        Me.calendar1.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.calendar1.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.calendar1.Location = New System.Drawing.Point(9, 62)
        Me.calendar1.Name = "calendar1"
        Me.calendar1.SelectionEnd = New Date(2009, 1, 22, 0, 0, 0, 0)
        Me.calendar1.SelectionRange = New Gizmox.WebGUI.Forms.SelectionRange(New Date(2009, 1, 22, 0, 0, 0, 0), New Date(2009, 1, 22, 0, 0, 0, 0))
        Me.calendar1.SelectionStart = New Date(2009, 1, 22, 0, 0, 0, 0)
        Me.calendar1.Size = New System.Drawing.Size(178, 163)
        Me.calendar1.TabIndex = 2
        Me.calendar1.Value = New Date(2009, 1, 22, 0, 0, 0, 0)
        '
        'txtData1
        '
        Me.txtData1.Size = New System.Drawing.Size(69, 21)
        Me.txtData1.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtData1.CustomStyle = "Masked"
        Me.txtData1.CustomTemplate = "MaskedTextBoxData"
        Me.txtData1.Location = New System.Drawing.Point(9, 231)
        Me.txtData1.Name = "txtData1"
        Me.txtData1.TabIndex = 0
        '
        'btnHoje1
        '
        Me.btnHoje1.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnHoje1.BackColor = System.Drawing.Color.White
        Me.btnHoje1.CustomTemplate = "BtLetraH"
        Me.btnHoje1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHoje1.ForeColor = System.Drawing.Color.Blue
        Me.btnHoje1.Location = New System.Drawing.Point(164, 228)
        Me.btnHoje1.Name = "btnHoje1"
        Me.btnHoje1.Size = New System.Drawing.Size(23, 25)
        Me.btnHoje1.TabIndex = 2
        Me.btnHoje1.Text = "H"
        Me.ToolTip1.SetToolTip(Me.btnHoje1, "Mostra o dia de hoje no calendário")
        '
        'btnHoje2
        '
        Me.btnHoje2.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnHoje2.BackColor = System.Drawing.Color.White
        Me.btnHoje2.CustomTemplate = "BtLetraH"
        Me.btnHoje2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHoje2.ForeColor = System.Drawing.Color.Blue
        Me.btnHoje2.Location = New System.Drawing.Point(352, 228)
        Me.btnHoje2.Name = "btnHoje2"
        Me.btnHoje2.Size = New System.Drawing.Size(23, 25)
        Me.btnHoje2.TabIndex = 2
        Me.btnHoje2.Text = "H"
        Me.ToolTip1.SetToolTip(Me.btnHoje2, "Mostra o dia de hoje no calendário")
        '
        'calendar2
        '
        Me.calendar2.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.calendar2.Cursor = Gizmox.WebGUI.Forms.Cursors.Hand
        Me.calendar2.Location = New System.Drawing.Point(197, 62)
        Me.calendar2.Name = "calendar2"
        Me.calendar2.SelectionEnd = New Date(2009, 1, 22, 0, 0, 0, 0)
        Me.calendar2.SelectionRange = New Gizmox.WebGUI.Forms.SelectionRange(New Date(2009, 1, 22, 0, 0, 0, 0), New Date(2009, 1, 22, 0, 0, 0, 0))
        Me.calendar2.SelectionStart = New Date(2009, 1, 22, 0, 0, 0, 0)
        Me.calendar2.Size = New System.Drawing.Size(178, 163)
        Me.calendar2.TabIndex = 2
        Me.calendar2.Value = New Date(2009, 1, 22, 0, 0, 0, 0)
        '
        'txtData2
        '
        Me.txtData2.Size = New System.Drawing.Size(69, 21)
        Me.txtData2.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtData2.CustomStyle = "Masked"
        Me.txtData2.CustomTemplate = "MaskedTextBoxData"
        Me.txtData2.Location = New System.Drawing.Point(197, 231)
        Me.txtData2.Name = "txtData2"
        Me.txtData2.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.Label1.CustomTemplate = "already_styled"
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 37)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(178, 25)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Início"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label2.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.Label2.CustomTemplate = "already_styled"
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(197, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(178, 25)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Fim"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btSelect
        '
        Me.btSelect.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btSelect.CustomTemplate = "BtSoTexto"
        Me.btSelect.Location = New System.Drawing.Point(298, 267)
        Me.btSelect.Name = "btSelect"
        Me.btSelect.Size = New System.Drawing.Size(77, 23)
        Me.btSelect.TabIndex = 4
        Me.btSelect.Text = "Definir"
        '
        'btAllYear
        '
        Me.btAllYear.CustomTemplate = "BtSoTexto"
        Me.btAllYear.Location = New System.Drawing.Point(9, 9)
        Me.btAllYear.Name = "btAllYear"
        Me.btAllYear.Size = New System.Drawing.Size(91, 23)
        Me.btAllYear.TabIndex = 4
        Me.btAllYear.Text = "Todo o ano"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Left), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.Label3.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.DarkRed
        Me.Label3.Location = New System.Drawing.Point(9, 259)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(283, 34)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "Para aplicar os intervalos definidos, é necessário gravar esta secção das configu" & _
    "rações"
        '
        'JInsereIntervaloData
        '
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btAllYear)
        Me.Controls.Add(Me.btSelect)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtData2)
        Me.Controls.Add(Me.calendar2)
        Me.Controls.Add(Me.btnHoje2)
        Me.Controls.Add(Me.btnHoje1)
        Me.Controls.Add(Me.calendar1)
        Me.Controls.Add(Me.txtData1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(386, 299)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterParent
        Me.Text = "Definir intervalo de datas"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents txtData1 As Gizmox.WebGUI.Forms.MaskedTextBox
    Private WithEvents calendar1 As Gizmox.WebGUI.Forms.MonthCalendar
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents btnHoje1 As Gizmox.WebGUI.Forms.Button
    Private WithEvents btnHoje2 As Gizmox.WebGUI.Forms.Button
    Private WithEvents calendar2 As Gizmox.WebGUI.Forms.MonthCalendar
    Private WithEvents txtData2 As Gizmox.WebGUI.Forms.MaskedTextBox
    Private WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Private WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Private WithEvents btSelect As Gizmox.WebGUI.Forms.Button
    Private WithEvents btAllYear As Gizmox.WebGUI.Forms.Button
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
End Class
