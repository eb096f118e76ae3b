<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherTipoRelatorioProfissional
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
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkbPDF = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkbExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkWord = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right),Gizmox.WebGUI.Forms.AnchorStyles)
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(236, 138)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir,"Imprimir")
        Me.BtImprimir.Visible = false
        '
        'CkbPDF
        '
        Me.CkbPDF.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbPDF.CustomTemplate = "TemporarioCheckBox"
        Me.CkbPDF.ForeColor = System.Drawing.Color.Blue
        Me.CkbPDF.Location = New System.Drawing.Point(56, 42)
        Me.CkbPDF.Name = "CkbPDF"
        Me.CkbPDF.Size = New System.Drawing.Size(144, 24)
        Me.CkbPDF.TabIndex = 3
        Me.CkbPDF.Text = "Formato PDF"
        '
        'CkbExcel
        '
        Me.CkbExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkbExcel.CustomTemplate = "TemporarioCheckBox"
        Me.CkbExcel.ForeColor = System.Drawing.Color.Blue
        Me.CkbExcel.Location = New System.Drawing.Point(56, 72)
        Me.CkbExcel.Name = "CkbExcel"
        Me.CkbExcel.Size = New System.Drawing.Size(144, 24)
        Me.CkbExcel.TabIndex = 4
        Me.CkbExcel.Text = "Formato Excel"
        '
        'chkWord
        '
        Me.chkWord.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkWord.CustomTemplate = "TemporarioCheckBox"
        Me.chkWord.ForeColor = System.Drawing.Color.Blue
        Me.chkWord.Location = New System.Drawing.Point(56, 103)
        Me.chkWord.Name = "chkWord"
        Me.chkWord.Size = New System.Drawing.Size(144, 24)
        Me.chkWord.TabIndex = 4
        Me.chkWord.Text = "Formato Word"
        '
        'JEscolherTipoRelatorioProfissional
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkWord)
        Me.Controls.Add(Me.CkbExcel)
        Me.Controls.Add(Me.CkbPDF)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 168)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkbPDF As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkbExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents chkWord As Gizmox.WebGUI.Forms.CheckBox
End Class
