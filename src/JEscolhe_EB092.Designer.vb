<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_EB092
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
        Me.cmb = New Gizmox.WebGUI.Forms.ComboBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkNumHoras = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btImprimir
        '
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(233, 92)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 0
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'cmb
        '
        Me.cmb.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmb.CustomTemplate = "TemporarioComboBox"
        Me.cmb.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmb.ForeColor = System.Drawing.Color.DimGray
        Me.cmb.Location = New System.Drawing.Point(16, 17)
        Me.cmb.Name = "cmb"
        Me.cmb.Size = New System.Drawing.Size(242, 21)
        Me.cmb.TabIndex = 0
        '
        'ToolTip1
        '
        '
        'chkNumHoras
        '
        Me.chkNumHoras.Checked = True
        Me.chkNumHoras.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkNumHoras.CustomTemplate = "TemporarioCheckBox"
        Me.chkNumHoras.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNumHoras.ForeColor = System.Drawing.Color.Blue
        Me.chkNumHoras.Location = New System.Drawing.Point(16, 54)
        Me.chkNumHoras.Name = "chkNumHoras"
        Me.chkNumHoras.Size = New System.Drawing.Size(170, 24)
        Me.chkNumHoras.TabIndex = 3
        Me.chkNumHoras.Text = "Validar nº mínimo de horas"
        '
        'JEscolhe_EB092
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.chkNumHoras)
        Me.Controls.Add(Me.btImprimir)
        Me.Controls.Add(Me.cmb)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(274, 127)
        Me.Text = "MÊS"
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents cmb As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkNumHoras As Gizmox.WebGUI.Forms.CheckBox
End Class
