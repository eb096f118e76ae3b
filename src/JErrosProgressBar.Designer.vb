Imports Gizmox.WebGUI.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JErrosProgressBar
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

    'NOTA: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnPrint = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.txtErros = New Gizmox.WebGUI.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right
        Me.btnPrint.BackColor = System.Drawing.Color.White
        Me.btnPrint.CustomTemplate = "BtImprime_Style"
        Me.btnPrint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPrint.ForeColor = System.Drawing.Color.Blue
        Me.btnPrint.Location = New System.Drawing.Point(466, 285)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(25, 25)
        Me.btnPrint.TabIndex = 0
        Me.btnPrint.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnPrint, "Imprimir")
        '
        'txtErros
        '
        Me.txtErros.AllowDrag = False
        Me.txtErros.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Gainsboro)
        Me.txtErros.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtErros.ForeColor = System.Drawing.Color.DimGray
        Me.txtErros.Location = New System.Drawing.Point(12, 13)
        Me.txtErros.Multiline = True
        Me.txtErros.Name = "txtErros"
        Me.txtErros.ReadOnly = True
        Me.txtErros.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
        Me.txtErros.Size = New System.Drawing.Size(479, 259)
        Me.txtErros.TabIndex = 8
        '
        'JErrosProgressBar
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.txtErros)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(505, 317)
        Me.Text = "ERROS"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnPrint As Gizmox.WebGUI.Forms.Button
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents txtErros As Gizmox.WebGUI.Forms.TextBox
End Class
