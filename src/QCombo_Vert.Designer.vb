<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QCombo_Vert
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblLegenda = New Gizmox.WebGUI.Forms.Label()
        Me.cbxDados = New Gizmox.WebGUI.Forms.ComboBox()
        Me.TableLayoutPanel1 = New Gizmox.WebGUI.Forms.TableLayoutPanel()
        Me.txtExtra = New Gizmox.WebGUI.Forms.TextBox()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.pnlTop = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel1.SuspendLayout
        Me.pnlTop.SuspendLayout
        Me.SuspendLayout
        '
        'lblLegenda
        '
        Me.lblLegenda.CustomTemplate = "LegendasCEduPergunta"
        Me.lblLegenda.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.lblLegenda.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.lblLegenda.Location = New System.Drawing.Point(0, 0)
        Me.lblLegenda.Name = "lblLegenda"
        Me.lblLegenda.Size = New System.Drawing.Size(1171, 18)
        Me.lblLegenda.TabIndex = 0
        Me.lblLegenda.Text = " "
        Me.lblLegenda.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbxDados
        '
        Me.cbxDados.CustomTemplate = "TemporarioComboBox"
        Me.cbxDados.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxDados.Font = New System.Drawing.Font("Trebuchet MS", 8.25!)
        Me.cbxDados.FormattingEnabled = true
        Me.cbxDados.Location = New System.Drawing.Point(0, 5)
        Me.cbxDados.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.cbxDados.Name = "cbxDados"
        Me.cbxDados.Size = New System.Drawing.Size(382, 24)
        Me.cbxDados.TabIndex = 1
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add((New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Percent, 60!)))
        Me.TableLayoutPanel1.ColumnStyles.Add((New Gizmox.WebGUI.Forms.ColumnStyle(Gizmox.WebGUI.Forms.SizeType.Percent, 40!)))
        Me.TableLayoutPanel1.Controls.Add(Me.cbxDados, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.txtExtra, 1, 0)
        Me.TableLayoutPanel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 18)
        Me.TableLayoutPanel1.Margin = New Gizmox.WebGUI.Forms.Padding(5, 0, 0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add((New Gizmox.WebGUI.Forms.RowStyle(Gizmox.WebGUI.Forms.SizeType.Percent, 100!)))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1171, 34)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'txtExtra
        '
        Me.txtExtra.AllowDrag = false
        Me.txtExtra.Location = New System.Drawing.Point(707, 5)
        Me.txtExtra.Margin = New Gizmox.WebGUI.Forms.Padding(5, 5, 0, 0)
        Me.txtExtra.Name = "txtExtra"
        Me.txtExtra.Size = New System.Drawing.Size(250, 24)
        Me.txtExtra.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TableLayoutPanel1)
        Me.Panel1.Controls.Add(Me.pnlTop)
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1171, 439)
        Me.Panel1.TabIndex = 7
        '
        'pnlTop
        '
        Me.pnlTop.Controls.Add(Me.lblLegenda)
        Me.pnlTop.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.pnlTop.Location = New System.Drawing.Point(0, 0)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(1171, 18)
        Me.pnlTop.TabIndex = 0
        '
        'QCombo_Vert
        '
        Me.Controls.Add(Me.Panel1)
        Me.Size = New System.Drawing.Size(644, 53)
        Me.Panel1.ResumeLayout(false)
        Me.pnlTop.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
    Friend WithEvents lblLegenda As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cbxDados As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents TableLayoutPanel1 As Gizmox.WebGUI.Forms.TableLayoutPanel
    Friend WithEvents txtExtra As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents pnlTop As Gizmox.WebGUI.Forms.Panel

End Class
