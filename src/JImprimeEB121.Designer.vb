<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JImprimeEB121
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
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.cbxImprimeTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.cbxImprimeDocs = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(101, 94)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 5
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'cbxImprimeTodos
        '
        Me.cbxImprimeTodos.AutoSize = True
        Me.cbxImprimeTodos.CustomTemplate = "TemporarioCheckBox"
        Me.cbxImprimeTodos.ForeColor = System.Drawing.Color.Blue
        Me.cbxImprimeTodos.Location = New System.Drawing.Point(28, 27)
        Me.cbxImprimeTodos.Name = "cbxImprimeTodos"
        Me.cbxImprimeTodos.Size = New System.Drawing.Size(94, 17)
        Me.cbxImprimeTodos.TabIndex = 3
        Me.cbxImprimeTodos.Text = "Imprimir todos"
        '
        'cbxImprimeDocs
        '
        Me.cbxImprimeDocs.AutoSize = True
        Me.cbxImprimeDocs.CustomTemplate = "TemporarioCheckBox"
        Me.cbxImprimeDocs.ForeColor = System.Drawing.Color.Blue
        Me.cbxImprimeDocs.Location = New System.Drawing.Point(28, 61)
        Me.cbxImprimeDocs.Name = "cbxImprimeDocs"
        Me.cbxImprimeDocs.Size = New System.Drawing.Size(102, 17)
        Me.cbxImprimeDocs.TabIndex = 4
        Me.cbxImprimeDocs.Text = "Imprimir anexos"
        '
        'JImprimeEB121
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.cbxImprimeDocs)
        Me.Controls.Add(Me.cbxImprimeTodos)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(153, 128)
        Me.Text = "CONFIGURAÇÕES"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents cbxImprimeTodos As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents cbxImprimeDocs As Gizmox.WebGUI.Forms.CheckBox
End Class
