<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JImprimeEB125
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
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox
        Me.rbOP1 = New Gizmox.WebGUI.Forms.RadioButton
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox
        Me.rbOP2 = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbOP3 = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbOP4 = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbOP5 = New Gizmox.WebGUI.Forms.RadioButton
        Me.txtOutro = New Gizmox.WebGUI.Forms.TextBox
        Me.gbFormato.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.Blue
        Me.btImprimir.Location = New System.Drawing.Point(461, 279)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(25, 25)
        Me.btImprimir.TabIndex = 5
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(105, 24)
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
        Me.rbtDoc.Location = New System.Drawing.Point(312, 24)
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
        Me.gbFormato.Location = New System.Drawing.Point(14, 9)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(472, 60)
        Me.gbFormato.TabIndex = 0
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'rbOP1
        '
        Me.rbOP1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbOP1.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbOP1.ForeColor = System.Drawing.Color.Blue
        Me.rbOP1.Location = New System.Drawing.Point(19, 22)
        Me.rbOP1.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbOP1.Name = "rbOP1"
        Me.rbOP1.Size = New System.Drawing.Size(436, 24)
        Me.rbOP1.TabIndex = 0
        Me.rbOP1.Tag = "1"
        Me.rbOP1.Text = "Reside a menos de 3Km do estabelecimento de ensino (sem refeitório)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtOutro)
        Me.GroupBox1.Controls.Add(Me.rbOP5)
        Me.GroupBox1.Controls.Add(Me.rbOP4)
        Me.GroupBox1.Controls.Add(Me.rbOP3)
        Me.GroupBox1.Controls.Add(Me.rbOP2)
        Me.GroupBox1.Controls.Add(Me.rbOP1)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(14, 78)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(472, 190)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Motivo(s) de não estar abrangido pelo âmbito do serviço de transporte escolar:"
        '
        'rbOP2
        '
        Me.rbOP2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbOP2.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbOP2.ForeColor = System.Drawing.Color.Blue
        Me.rbOP2.Location = New System.Drawing.Point(19, 51)
        Me.rbOP2.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbOP2.Name = "rbOP2"
        Me.rbOP2.Size = New System.Drawing.Size(436, 24)
        Me.rbOP2.TabIndex = 0
        Me.rbOP2.Tag = "1"
        Me.rbOP2.Text = "Reside a menos de 4Km do estabelecimento de ensino (com refeitório)"
        '
        'rbOP3
        '
        Me.rbOP3.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbOP3.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbOP3.ForeColor = System.Drawing.Color.Blue
        Me.rbOP3.Location = New System.Drawing.Point(19, 80)
        Me.rbOP3.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbOP3.Name = "rbOP3"
        Me.rbOP3.Size = New System.Drawing.Size(436, 33)
        Me.rbOP3.TabIndex = 0
        Me.rbOP3.Tag = "1"
        Me.rbOP3.Text = "Frequenta o curso noturno (não tendo sido obrigatoriamente deslocado de curso diu" & _
            "rno para frequência de curso noturno)"
        '
        'rbOP4
        '
        Me.rbOP4.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbOP4.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbOP4.ForeColor = System.Drawing.Color.Blue
        Me.rbOP4.Location = New System.Drawing.Point(19, 118)
        Me.rbOP4.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbOP4.Name = "rbOP4"
        Me.rbOP4.Size = New System.Drawing.Size(436, 33)
        Me.rbOP4.TabIndex = 0
        Me.rbOP4.Tag = "1"
        Me.rbOP4.Text = "Reside nas áreas servidas por transportes urbanos e suburbanos das regiões de Lis" & _
            "boa e Porto (exceto alunos do ensino básico)"
        '
        'rbOP5
        '
        Me.rbOP5.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbOP5.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbOP5.ForeColor = System.Drawing.Color.Blue
        Me.rbOP5.Location = New System.Drawing.Point(19, 156)
        Me.rbOP5.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbOP5.Name = "rbOP5"
        Me.rbOP5.Size = New System.Drawing.Size(57, 24)
        Me.rbOP5.TabIndex = 0
        Me.rbOP5.Tag = "1"
        Me.rbOP5.Text = "Outro"
        '
        'txtOutro
        '
        Me.txtOutro.AllowDrag = False
        Me.txtOutro.Location = New System.Drawing.Point(75, 156)
        Me.txtOutro.Name = "txtOutro"
        Me.txtOutro.ReadOnly = True
        Me.txtOutro.Size = New System.Drawing.Size(380, 24)
        Me.txtOutro.TabIndex = 1
        '
        'JImprimeEB125
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.btImprimir)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(501, 313)
        Me.Text = "CONFIGURAÇÕES"
        Me.gbFormato.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
    Private WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbOP1 As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbOP2 As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbOP5 As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbOP4 As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbOP3 As Gizmox.WebGUI.Forms.RadioButton
    Friend WithEvents txtOutro As Gizmox.WebGUI.Forms.TextBox
End Class
