<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_Periodo_TodosAlunos_PDFouDOC
    Inherits InovarMais.Core.Web.FormBase

    'Form  substitui Dispose para limpar a lista de componentes.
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
        Me.rbtnNao = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtnSim = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ckbPDAsPreenchidas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.btnSave = New Gizmox.WebGUI.Forms.Button()
        Me.GroupBox1 = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbt1Periodo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt2Periodo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbt3Periodo = New Gizmox.WebGUI.Forms.RadioButton()
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox()
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton()
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox
        GroupBox2 = New Gizmox.WebGUI.Forms.GroupBox()
        GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnNao)
        GroupBox2.Controls.Add(Me.rbtnSim)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(13, 80)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Todos os alunos"
        '
        'rbtnNao
        '
        Me.rbtnNao.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnNao.ForeColor = System.Drawing.Color.Blue
        Me.rbtnNao.Location = New System.Drawing.Point(176, 24)
        Me.rbtnNao.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnNao.Name = "rbtnNao"
        Me.rbtnNao.Size = New System.Drawing.Size(75, 24)
        Me.rbtnNao.TabIndex = 3
        Me.rbtnNao.Tag = "2"
        Me.rbtnNao.Text = "Não"
        '
        'rbtnSim
        '
        Me.rbtnSim.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnSim.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnSim.ForeColor = System.Drawing.Color.Blue
        Me.rbtnSim.Location = New System.Drawing.Point(73, 24)
        Me.rbtnSim.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnSim.Name = "rbtnSim"
        Me.rbtnSim.Size = New System.Drawing.Size(75, 24)
        Me.rbtnSim.TabIndex = 2
        Me.rbtnSim.Tag = "1"
        Me.rbtnSim.Text = "Sim"
        '
        'ckbPDAsPreenchidas
        '
        Me.ckbPDAsPreenchidas.Checked = True
        Me.ckbPDAsPreenchidas.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.ckbPDAsPreenchidas.CustomTemplate = "TemporarioCheckBox"
        Me.ckbPDAsPreenchidas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ckbPDAsPreenchidas.ForeColor = System.Drawing.Color.White
        Me.ckbPDAsPreenchidas.Location = New System.Drawing.Point(101, 220)
        Me.ckbPDAsPreenchidas.Name = "ckbPDAsPreenchidas"
        Me.ckbPDAsPreenchidas.Size = New System.Drawing.Size(144, 24)
        Me.ckbPDAsPreenchidas.TabIndex = 8
        Me.ckbPDAsPreenchidas.Text = "PDAs Preenchidas"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(301, 220)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbt1Periodo)
        Me.GroupBox1.Controls.Add(Me.rbt2Periodo)
        Me.GroupBox1.Controls.Add(Me.rbt3Periodo)
        Me.GroupBox1.CustomTemplate = "TemporarioTitulo"
        Me.GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(13, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(313, 60)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "{0}"
        '
        'rbt1Periodo
        '
        Me.rbt1Periodo.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbt1Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt1Periodo.ForeColor = System.Drawing.Color.Blue
        Me.rbt1Periodo.Location = New System.Drawing.Point(24, 23)
        Me.rbt1Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbt1Periodo.Name = "rbt1Periodo"
        Me.rbt1Periodo.Size = New System.Drawing.Size(75, 24)
        Me.rbt1Periodo.TabIndex = 2
        Me.rbt1Periodo.Tag = "1"
        Me.rbt1Periodo.Text = "1º {0}"
        '
        'rbt2Periodo
        '
        Me.rbt2Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt2Periodo.ForeColor = System.Drawing.Color.Blue
        Me.rbt2Periodo.Location = New System.Drawing.Point(119, 23)
        Me.rbt2Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbt2Periodo.Name = "rbt2Periodo"
        Me.rbt2Periodo.Size = New System.Drawing.Size(75, 24)
        Me.rbt2Periodo.TabIndex = 3
        Me.rbt2Periodo.Tag = "2"
        Me.rbt2Periodo.Text = "2º {0}"
        '
        'rbt3Periodo
        '
        Me.rbt3Periodo.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbt3Periodo.ForeColor = System.Drawing.Color.Blue
        Me.rbt3Periodo.Location = New System.Drawing.Point(216, 23)
        Me.rbt3Periodo.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbt3Periodo.Name = "rbt3Periodo"
        Me.rbt3Periodo.Size = New System.Drawing.Size(75, 24)
        Me.rbt3Periodo.TabIndex = 4
        Me.rbt3Periodo.Tag = "3"
        Me.rbt3Periodo.Text = "3º {0}"
        '
        'gbFormato
        '
        Me.gbFormato.Controls.Add(Me.rbtPDF)
        Me.gbFormato.Controls.Add(Me.rbtDoc)
        Me.gbFormato.CustomTemplate = "TemporarioTitulo"
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(13, 148)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 60)
        Me.gbFormato.TabIndex = 4
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 24)
        Me.rbtPDF.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtPDF.Name = "rbtPDF"
        Me.rbtPDF.Size = New System.Drawing.Size(75, 24)
        Me.rbtPDF.TabIndex = 2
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
        Me.rbtDoc.TabIndex = 3
        Me.rbtDoc.Tag = "2"
        Me.rbtDoc.Text = "Word"
        '
        'JEscolhe_Periodo_TodosAlunos_PDFouDOC
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.ckbPDAsPreenchidas)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(Me.gbFormato)
        Me.Controls.Add(Me.GroupBox1)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(358, 260)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbt1Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt2Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbt3Periodo As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents GroupBox1 As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents rbtnNao As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnSim As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents ckbPDAsPreenchidas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip

End Class
