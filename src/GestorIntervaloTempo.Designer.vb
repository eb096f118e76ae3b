<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GestorIntervaloTempo
    Inherits InovarMais.Core.Web.UserControlBase 

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Form Designer
    'It can be modified using the WebGUI Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.flpConfiguracaoIntervalo = New Gizmox.WebGUI.Forms.FlowLayoutPanel
        Me.txtDias = New Gizmox.WebGUI.Forms.TextBox
        Me.txtHoras = New Gizmox.WebGUI.Forms.TextBox
        Me.txtMinutos = New Gizmox.WebGUI.Forms.TextBox
        Me.pnlDescricaoIntervalo = New Gizmox.WebGUI.Forms.Panel
        Me.lblDescricaoIntervalo = New Gizmox.WebGUI.Forms.Label
        Me.flpConfiguracaoIntervalo.SuspendLayout()
        Me.pnlDescricaoIntervalo.SuspendLayout()
        Me.SuspendLayout()
        '
        'flpConfiguracaoIntervalo
        '
        Me.flpConfiguracaoIntervalo.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.flpConfiguracaoIntervalo.Controls.Add(Me.txtDias)
        Me.flpConfiguracaoIntervalo.Controls.Add(Me.txtHoras)
        Me.flpConfiguracaoIntervalo.Controls.Add(Me.txtMinutos)
        Me.flpConfiguracaoIntervalo.Location = New System.Drawing.Point(0, 0)
        Me.flpConfiguracaoIntervalo.MinimumSize = New System.Drawing.Size(10, 20)
        Me.flpConfiguracaoIntervalo.Name = "flpConfiguracaoIntervalo"
        Me.flpConfiguracaoIntervalo.Size = New System.Drawing.Size(120, 20)
        Me.flpConfiguracaoIntervalo.TabIndex = 0
        '
        'txtDias
        '
        Me.txtDias.AllowDrag = False
        Me.txtDias.Location = New System.Drawing.Point(0, 0)
        Me.txtDias.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        Me.txtDias.MinimumSize = New System.Drawing.Size(20, 20)
        Me.txtDias.Name = "txtDias"
        Me.txtDias.Size = New System.Drawing.Size(40, 20)
        Me.txtDias.TabIndex = 0
        '
        'txtHoras
        '
        Me.txtHoras.AllowDrag = False
        Me.txtHoras.Location = New System.Drawing.Point(40, 0)
        Me.txtHoras.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        Me.txtHoras.MinimumSize = New System.Drawing.Size(20, 20)
        Me.txtHoras.Name = "txtHoras"
        Me.txtHoras.Size = New System.Drawing.Size(40, 20)
        Me.txtHoras.TabIndex = 0
        '
        'txtMinutos
        '
        Me.txtMinutos.AllowDrag = False
        Me.txtMinutos.Location = New System.Drawing.Point(80, 0)
        Me.txtMinutos.Margin = New Gizmox.WebGUI.Forms.Padding(0)
        Me.txtMinutos.MinimumSize = New System.Drawing.Size(20, 20)
        Me.txtMinutos.Name = "txtMinutos"
        Me.txtMinutos.Size = New System.Drawing.Size(40, 20)
        Me.txtMinutos.TabIndex = 0
        '
        'pnlDescricaoIntervalo
        '
        Me.pnlDescricaoIntervalo.Controls.Add(Me.lblDescricaoIntervalo)
        Me.pnlDescricaoIntervalo.Dock = Gizmox.WebGUI.Forms.DockStyle.Left
        Me.pnlDescricaoIntervalo.Location = New System.Drawing.Point(120, 0)
        Me.pnlDescricaoIntervalo.Name = "pnlDescricaoIntervalo"
        Me.pnlDescricaoIntervalo.Size = New System.Drawing.Size(155, 20)
        Me.pnlDescricaoIntervalo.TabIndex = 1
        '
        'lblDescricaoIntervalo
        '
        Me.lblDescricaoIntervalo.Location = New System.Drawing.Point(5, 0)
        Me.lblDescricaoIntervalo.Name = "lblDescricaoIntervalo"
        Me.lblDescricaoIntervalo.Size = New System.Drawing.Size(150, 20)
        Me.lblDescricaoIntervalo.TabIndex = 0
        Me.lblDescricaoIntervalo.Text = "x dias, x horas e x minutos"
        '
        'GestorIntervaloTempo
        '
        Me.Controls.Add(Me.pnlDescricaoIntervalo)
        Me.Controls.Add(Me.flpConfiguracaoIntervalo)
        Me.MinimumSize = New System.Drawing.Size(20, 20)
        Me.Size = New System.Drawing.Size(275, 20)
        Me.flpConfiguracaoIntervalo.ResumeLayout(False)
        Me.pnlDescricaoIntervalo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents flpConfiguracaoIntervalo As Gizmox.WebGUI.Forms.FlowLayoutPanel
    Private WithEvents txtDias As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtHoras As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents txtMinutos As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents pnlDescricaoIntervalo As Gizmox.WebGUI.Forms.Panel
    Private WithEvents lblDescricaoIntervalo As Gizmox.WebGUI.Forms.Label

End Class
