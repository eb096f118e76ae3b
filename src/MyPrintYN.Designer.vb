<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyPrintYN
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
        Me.btnPrint = New Gizmox.WebGUI.Forms.Button()
        Me.txtW = New Gizmox.WebGUI.Forms.TextBox()
        Me.btnY = New Gizmox.WebGUI.Forms.Button()
        Me.btnN = New Gizmox.WebGUI.Forms.Button()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnPrint.BackColor = System.Drawing.Color.White
        Me.btnPrint.CustomTemplate = "Print"
        Me.btnPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.Blue
        Me.btnPrint.Location = New System.Drawing.Point(497, 275)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(23, 25)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "I"
        '
        'txtW
        '
        Me.txtW.AllowDrag = False
        Me.txtW.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.txtW.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtW.Font = New System.Drawing.Font("Trebuchet MS", 9.0!)
        Me.txtW.Location = New System.Drawing.Point(5, 5)
        Me.txtW.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        Me.txtW.Multiline = True
        Me.txtW.Name = "txtW"
        Me.txtW.ReadOnly = True
        Me.txtW.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtW.Size = New System.Drawing.Size(515, 259)
        Me.txtW.TabIndex = 8
        '
        'btnY
        '
        Me.btnY.BackColor = System.Drawing.Color.White
        Me.btnY.CustomTemplate = "Sim_Style"
        Me.btnY.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnY.ForeColor = System.Drawing.Color.Blue
        Me.btnY.Location = New System.Drawing.Point(210, 277)
        Me.btnY.Name = "btnY"
        Me.btnY.Size = New System.Drawing.Size(31, 20)
        Me.btnY.TabIndex = 0
        Me.btnY.Text = "Sim"
        '
        'btnN
        '
        Me.btnN.BackColor = System.Drawing.Color.White
        Me.btnN.CustomTemplate = "Nao_Style"
        Me.btnN.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnN.ForeColor = System.Drawing.Color.Blue
        Me.btnN.Location = New System.Drawing.Point(262, 277)
        Me.btnN.Name = "btnN"
        Me.btnN.Size = New System.Drawing.Size(31, 20)
        Me.btnN.TabIndex = 0
        Me.btnN.Text = "Não"
        '
        'MyPrintYN
        '
        Me.Controls.Add(Me.btnN)
        Me.Controls.Add(Me.btnY)
        Me.Controls.Add(Me.txtW)
        Me.Controls.Add(Me.btnPrint)
        Me.Size = New System.Drawing.Size(525, 305)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnPrint As Gizmox.WebGUI.Forms.Button
    Private WithEvents txtW As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents btnY As Gizmox.WebGUI.Forms.Button
    Private WithEvents btnN As Gizmox.WebGUI.Forms.Button
End Class
