<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreImpressao_PDF_DOC
    Inherits Gizmox.WebGUI.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Gizmox.WebGUI.Forms 
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 0
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtDoc
        '
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(176, 24)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 1
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(5, 5)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'PreImpressao_PDF_DOC
        '
        Me.Controls.Add(Me.gbFormato)
        Me.Location = New System.Drawing.Point(5, 5)
        Me.Size = New System.Drawing.Size(328, 72)
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
End Class
