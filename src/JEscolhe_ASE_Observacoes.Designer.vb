<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_ASE_Observacoes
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
        Me.lblObs = New Gizmox.WebGUI.Forms.Label()
        Me.txtObs = New Gizmox.WebGUI.Forms.TextBox()
        Me.rbtASE_Sim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtASE_Nao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.chkPreencheMorada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.rbDocId = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbNISS = New Gizmox.WebGUI.Forms.RadioButton()
        Me.GroupBox3 = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        GroupBox1.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.lblObs)
        GroupBox2.Controls.Add(Me.txtObs)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(9, 137)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 127)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Observações"
        '
        'lblObs
        '
        Me.lblObs.BackColor = System.Drawing.Color.White
        Me.lblObs.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.lblObs.CustomTemplate = "LegendasCorPreto SoBorder"
        Me.lblObs.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.lblObs.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblObs.ForeColor = System.Drawing.Color.DarkGray
        Me.lblObs.Location = New System.Drawing.Point(3, 17)
        Me.lblObs.Name = "lblObs"
        Me.lblObs.Size = New System.Drawing.Size(307, 107)
        Me.lblObs.TabIndex = 1
        Me.lblObs.Text = "..."
        Me.lblObs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtObs
        '
        Me.txtObs.AllowDrag = False
        Me.txtObs.BackColor = System.Drawing.Color.Transparent
        Me.txtObs.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.None
        Me.txtObs.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.txtObs.Location = New System.Drawing.Point(3, 17)
        Me.txtObs.MaxLength = 300
        Me.txtObs.Multiline = True
        Me.txtObs.Name = "txtObs"
        Me.txtObs.Size = New System.Drawing.Size(307, 107)
        Me.txtObs.TabIndex = 0
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.rbtASE_Sim)
        GroupBox1.Controls.Add(Me.rbtASE_Nao)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(9, 8)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New System.Drawing.Size(313, 60)
        GroupBox1.TabIndex = 2
        GroupBox1.TabStop = False
        GroupBox1.Text = "Imprimir com escalão ASE?"
        '
        'rbtASE_Sim
        '
        Me.rbtASE_Sim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtASE_Sim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtASE_Sim.ForeColor = System.Drawing.Color.Blue
        Me.rbtASE_Sim.Location = New System.Drawing.Point(65, 24)
        Me.rbtASE_Sim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtASE_Sim.Name = "rbtASE_Sim"
        Me.rbtASE_Sim.Size = New System.Drawing.Size(75, 24)
        Me.rbtASE_Sim.TabIndex = 2
        Me.rbtASE_Sim.Tag = "1"
        Me.rbtASE_Sim.Text = "Sim"
        '
        'rbtASE_Nao
        '
        Me.rbtASE_Nao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtASE_Nao.ForeColor = System.Drawing.Color.Blue
        Me.rbtASE_Nao.Location = New System.Drawing.Point(199, 24)
        Me.rbtASE_Nao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtASE_Nao.Name = "rbtASE_Nao"
        Me.rbtASE_Nao.Size = New System.Drawing.Size(75, 24)
        Me.rbtASE_Nao.TabIndex = 3
        Me.rbtASE_Nao.Tag = "2"
        Me.rbtASE_Nao.Text = "Não"
        '
        'chkPreencheMorada
        '
        Me.chkPreencheMorada.Checked = True
        Me.chkPreencheMorada.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkPreencheMorada.CustomTemplate = "TemporarioCheckBox"
        Me.chkPreencheMorada.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPreencheMorada.ForeColor = System.Drawing.Color.White
        Me.chkPreencheMorada.Location = New System.Drawing.Point(124, 337)
        Me.chkPreencheMorada.Name = "chkPreencheMorada"
        Me.chkPreencheMorada.Size = New System.Drawing.Size(70, 24)
        Me.chkPreencheMorada.TabIndex = 8
        Me.chkPreencheMorada.Text = "Morada"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(297, 337)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.Checked = True
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(65, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 8
        Me.rbtPDF.Tag = "1"
        Me.rbtPDF.Text = "PDF"
        '
        'rbtDoc
        '
        Me.rbtDoc.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtDoc.ForeColor = System.Drawing.Color.Blue
        Me.rbtDoc.Location = New System.Drawing.Point(199, 24)
        Me.rbtDoc.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtDoc.Name = "rbtDoc"
        Me.rbtDoc.Size = New System.Drawing.Size(75, 24)
        Me.rbtDoc.TabIndex = 9
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(9, 270)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 7
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'rbDocId
        '
        Me.rbDocId.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbDocId.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbDocId.ForeColor = System.Drawing.Color.Blue
        Me.rbDocId.Location = New System.Drawing.Point(65, 24)
        Me.rbDocId.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbDocId.Name = "rbDocId"
        Me.rbDocId.Size = New System.Drawing.Size(121, 24)
        Me.rbDocId.TabIndex = 8
        Me.rbDocId.Tag = "1"
        Me.rbDocId.Text = "Doc. Identificação"
        '
        'rbNISS
        '
        Me.rbNISS.Checked = True
        Me.rbNISS.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbNISS.ForeColor = System.Drawing.Color.Blue
        Me.rbNISS.Location = New System.Drawing.Point(199, 24)
        Me.rbNISS.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbNISS.Name = "rbNISS"
        Me.rbNISS.Size = New System.Drawing.Size(75, 24)
        Me.rbNISS.TabIndex = 9
        Me.rbNISS.Tag = "2"
        Me.rbNISS.Text = "NISS"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.rbDocId)
        Me.GroupBox3.Controls.Add(Me.rbNISS)
        Me.GroupBox3.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Standard
        Me.GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox3.Location = New System.Drawing.Point(12, 77)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(313, 60)
        Me.GroupBox3.TabIndex = 7
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Tipo de identificação"
        '
        'JEscolhe_ASE_Observacoes
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.chkPreencheMorada)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(GroupBox1)
        Me.Controls.Add(GroupBox2)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(333, 378)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtASE_Sim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtASE_Nao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents txtObs As Gizmox.WebGUI.Forms.TextBox
    Private WithEvents chkPreencheMorada As Gizmox.WebGUI.Forms.CheckBox
    Private WithEvents lblObs As Gizmox.WebGUI.Forms.Label
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents rbDocId As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbNISS As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents GroupBox3 As Gizmox.WebGUI.Forms.GroupBox
End Class
