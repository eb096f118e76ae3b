Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports System.Drawing

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JMotivo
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
    Private components As IContainer


    'OBSERVAÇÃO: Os procedimentos a seguir são exigidos pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnGravar = New Gizmox.WebGUI.Forms.Button
        Me.lblMotivo = New Gizmox.WebGUI.Forms.Label
        Me.txtMotivo = New Gizmox.WebGUI.Forms.TextBox
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.SuspendLayout()
        '
        'btnGravar
        '
        Me.btnGravar.Anchor = Nothing
        Me.btnGravar.BackColor = System.Drawing.Color.White
        Me.btnGravar.CustomTemplate = "BtGravar_Style"
        Me.btnGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGravar.ForeColor = System.Drawing.Color.Blue
        Me.btnGravar.Location = New System.Drawing.Point(476, 45)
        Me.btnGravar.Name = "btnGravar"
        Me.btnGravar.Size = New System.Drawing.Size(25, 25)
        Me.btnGravar.TabIndex = 4
        Me.btnGravar.Text = "G"
        Me.ToolTip1.SetToolTip(Me.btnGravar, "Gravar")
        '
        'lblMotivo
        '
        Me.lblMotivo.CustomTemplate = "TemporarioLegendasLeft"
        Me.lblMotivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMotivo.ForeColor = System.Drawing.Color.Blue
        Me.lblMotivo.Location = New System.Drawing.Point(9, 9)
        Me.lblMotivo.Name = "lblMotivo"
        Me.lblMotivo.Size = New System.Drawing.Size(82, 23)
        Me.lblMotivo.TabIndex = 0
        Me.lblMotivo.Text = "Motivo"
        Me.lblMotivo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMotivo
        '
        Me.txtMotivo.AllowDrag = False
        Me.txtMotivo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightSteelBlue)
        Me.txtMotivo.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtMotivo.Location = New System.Drawing.Point(94, 12)
        Me.txtMotivo.MaxLength = 128
        Me.txtMotivo.Name = "txtParametro"
        Me.txtMotivo.Size = New System.Drawing.Size(407, 20)
        Me.txtMotivo.TabIndex = 2
        '
        'JMotivo
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.btnGravar)
        Me.Controls.Add(Me.txtMotivo)
        Me.Controls.Add(Me.lblMotivo)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(520, 79)
        Me.Text = "Motivo(s) de não estar abrangido pelo âmbito do serviço de transporte escolar:"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnGravar As Button
    Private WithEvents txtMotivo As TextBox
    Private WithEvents lblMotivo As Label
    Friend WithEvents ToolTip1 As ToolTip
End Class
