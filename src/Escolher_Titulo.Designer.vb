<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Escolher_Titulo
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
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.txtTitulo = New Gizmox.WebGUI.Forms.TextBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(13, 12)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(40, 20)
        Label1.TabIndex = 1
        Label1.Text = "Título"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(369, 51)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'txtTitulo
        '
        Me.txtTitulo.AllowDrag = False
        Me.txtTitulo.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.txtTitulo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.txtTitulo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtTitulo.ForeColor = System.Drawing.Color.DimGray
        Me.txtTitulo.Location = New System.Drawing.Point(59, 12)
        Me.txtTitulo.Name = "txtTitulo"
        Me.txtTitulo.Size = New System.Drawing.Size(335, 20)
        Me.txtTitulo.TabIndex = 4
        '
        'Escolher_Titulo
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.txtTitulo)
        Me.Controls.Add(Label1)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(420, 91)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents txtTitulo As Gizmox.WebGUI.Forms.TextBox
End Class
