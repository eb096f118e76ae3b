<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolhe_NivelEnsino_Turmas_EB031e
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
        Me.cmbNivel = New Gizmox.WebGUI.Forms.ComboBox
        Me.cmbEscola = New Gizmox.WebGUI.Forms.ComboBox
        Me.cmbFase = New Gizmox.WebGUI.Forms.ComboBox
        Me.cmbTurmas = New Gizmox.WebGUI.Forms.ComboBox
        Me.btnSave = New Gizmox.WebGUI.Forms.Button
        Me.rbtPDF = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtDoc = New Gizmox.WebGUI.Forms.RadioButton
        Me.gbFormato = New Gizmox.WebGUI.Forms.GroupBox
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
        Me.rbtnOmitido = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtnCompleto = New Gizmox.WebGUI.Forms.RadioButton
        Me.rbtnAbreviado = New Gizmox.WebGUI.Forms.RadioButton
        Dim GroupBox10 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox1 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox3 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox4 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        Dim GroupBox2 As Gizmox.WebGUI.Forms.GroupBox = New Gizmox.WebGUI.Forms.GroupBox
        GroupBox10.SuspendLayout()
        GroupBox1.SuspendLayout()
        GroupBox3.SuspendLayout()
        GroupBox4.SuspendLayout()
        Me.gbFormato.SuspendLayout()
        GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox10
        '
        GroupBox10.Controls.Add(Me.cmbNivel)
        GroupBox10.CustomTemplate = "TemporarioTitulo"
        GroupBox10.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox10.ForeColor = System.Drawing.Color.Blue
        GroupBox10.Location = New System.Drawing.Point(9, 55)
        GroupBox10.Name = "gbNivel"
        GroupBox10.Size = New System.Drawing.Size(313, 50)
        GroupBox10.TabIndex = 5
        GroupBox10.TabStop = False
        GroupBox10.Text = "Nível de ensino"
        '
        'cmbNivel
        '
        Me.cmbNivel.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbNivel.CustomTemplate = "TemporarioComboBox"
        Me.cmbNivel.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbNivel.ForeColor = System.Drawing.Color.DimGray
        Me.cmbNivel.FormattingEnabled = True
        Me.cmbNivel.Location = New System.Drawing.Point(19, 19)
        Me.cmbNivel.Name = "cmbNivel"
        Me.cmbNivel.Size = New System.Drawing.Size(276, 21)
        Me.cmbNivel.TabIndex = 6
        '
        'GroupBox1
        '
        GroupBox1.Controls.Add(Me.cmbEscola)
        GroupBox1.CustomTemplate = "TemporarioTitulo"
        GroupBox1.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox1.ForeColor = System.Drawing.Color.Blue
        GroupBox1.Location = New System.Drawing.Point(9, 5)
        GroupBox1.Name = "gbEscola"
        GroupBox1.Size = New System.Drawing.Size(313, 50)
        GroupBox1.TabIndex = 5
        GroupBox1.TabStop = False
        GroupBox1.Text = "Escola"
        '
        'cmbEscola
        '
        Me.cmbEscola.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbEscola.CustomTemplate = "TemporarioComboBox"
        Me.cmbEscola.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbEscola.DropDownWidth = 275
        Me.cmbEscola.ForeColor = System.Drawing.Color.DimGray
        Me.cmbEscola.FormattingEnabled = True
        Me.cmbEscola.Location = New System.Drawing.Point(19, 19)
        Me.cmbEscola.Name = "cmbEscola"
        Me.cmbEscola.Size = New System.Drawing.Size(276, 21)
        Me.cmbEscola.TabIndex = 6
        '
        'GroupBox3
        '
        GroupBox3.Controls.Add(Me.cmbFase)
        GroupBox3.CustomTemplate = "TemporarioTitulo"
        GroupBox3.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox3.ForeColor = System.Drawing.Color.Blue
        GroupBox3.Location = New System.Drawing.Point(9, 105)
        GroupBox3.Name = "gbFase"
        GroupBox3.Size = New System.Drawing.Size(313, 50)
        GroupBox3.TabIndex = 5
        GroupBox3.TabStop = False
        GroupBox3.Text = "Fase"
        '
        'cmbFase
        '
        Me.cmbFase.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbFase.CustomTemplate = "TemporarioComboBox"
        Me.cmbFase.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbFase.ForeColor = System.Drawing.Color.DimGray
        Me.cmbFase.FormattingEnabled = True
        Me.cmbFase.Location = New System.Drawing.Point(19, 19)
        Me.cmbFase.Name = "cmbFase"
        Me.cmbFase.Size = New System.Drawing.Size(276, 21)
        Me.cmbFase.TabIndex = 6
        '
        'GroupBox4
        '
        GroupBox4.Controls.Add(Me.cmbTurmas)
        GroupBox4.CustomTemplate = "TemporarioTitulo"
        GroupBox4.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox4.ForeColor = System.Drawing.Color.Blue
        GroupBox4.Location = New System.Drawing.Point(9, 155)
        GroupBox4.Name = "gbTurmas"
        GroupBox4.Size = New System.Drawing.Size(313, 50)
        GroupBox4.TabIndex = 5
        GroupBox4.TabStop = False
        GroupBox4.Text = "Turma"
        '
        'cmbTurmas
        '
        Me.cmbTurmas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
        Me.cmbTurmas.CustomTemplate = "TemporarioComboBox"
        Me.cmbTurmas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbTurmas.ForeColor = System.Drawing.Color.DimGray
        Me.cmbTurmas.FormattingEnabled = True
        Me.cmbTurmas.Location = New System.Drawing.Point(19, 19)
        Me.cmbTurmas.Name = "cmbTurmas"
        Me.cmbTurmas.Size = New System.Drawing.Size(276, 21)
        Me.cmbTurmas.TabIndex = 6
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.White
        Me.btnSave.CustomTemplate = "BtImprime_Style"
        Me.btnSave.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSave.ForeColor = System.Drawing.Color.Blue
        Me.btnSave.Location = New System.Drawing.Point(295, 326)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(25, 25)
        Me.btnSave.TabIndex = 11
        Me.btnSave.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btnSave, "Imprimir")
        '
        'rbtPDF
        '
        Me.rbtPDF.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtPDF.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtPDF.ForeColor = System.Drawing.Color.Blue
        Me.rbtPDF.Location = New System.Drawing.Point(73, 19)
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
        Me.rbtDoc.Location = New System.Drawing.Point(176, 19)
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
        Me.gbFormato.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbFormato.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbFormato.ForeColor = System.Drawing.Color.Blue
        Me.gbFormato.Location = New System.Drawing.Point(9, 205)
        Me.gbFormato.Name = "gbFormato"
        Me.gbFormato.Size = New System.Drawing.Size(313, 50)
        Me.gbFormato.TabIndex = 7
        Me.gbFormato.TabStop = False
        Me.gbFormato.Text = "Formato"
        '
        'rbtnOmitido
        '
        Me.rbtnOmitido.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnOmitido.ForeColor = System.Drawing.Color.Blue
        Me.rbtnOmitido.Location = New System.Drawing.Point(236, 23)
        Me.rbtnOmitido.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnOmitido.Name = "rbtnOmitido"
        Me.rbtnOmitido.Size = New System.Drawing.Size(62, 24)
        Me.rbtnOmitido.TabIndex = 3
        Me.rbtnOmitido.Tag = "2"
        Me.rbtnOmitido.Text = "Omitido"
        '
        'rbtnCompleto
        '
        Me.rbtnCompleto.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnCompleto.ForeColor = System.Drawing.Color.Blue
        Me.rbtnCompleto.Location = New System.Drawing.Point(127, 23)
        Me.rbtnCompleto.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnCompleto.Name = "rbtnCompleto"
        Me.rbtnCompleto.Size = New System.Drawing.Size(75, 24)
        Me.rbtnCompleto.TabIndex = 3
        Me.rbtnCompleto.Tag = "2"
        Me.rbtnCompleto.Text = "Completo"
        '
        'rbtnAbreviado
        '
        Me.rbtnAbreviado.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.rbtnAbreviado.Checked = True
        Me.rbtnAbreviado.CustomTemplate = "TemporarioRadioButtonStyler"
        Me.rbtnAbreviado.ForeColor = System.Drawing.Color.Blue
        Me.rbtnAbreviado.Location = New System.Drawing.Point(15, 23)
        Me.rbtnAbreviado.Margin = New Gizmox.WebGUI.Forms.Padding(0, 5, 0, 0)
        Me.rbtnAbreviado.Name = "rbtnAbreviado"
        Me.rbtnAbreviado.Size = New System.Drawing.Size(75, 24)
        Me.rbtnAbreviado.TabIndex = 2
        Me.rbtnAbreviado.Tag = "1"
        Me.rbtnAbreviado.Text = "Abreviado"
        '
        'GroupBox2
        '
        GroupBox2.Controls.Add(Me.rbtnOmitido)
        GroupBox2.Controls.Add(Me.rbtnCompleto)
        GroupBox2.Controls.Add(Me.rbtnAbreviado)
        GroupBox2.CustomTemplate = "TemporarioTitulo"
        GroupBox2.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        GroupBox2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        GroupBox2.ForeColor = System.Drawing.Color.Blue
        GroupBox2.Location = New System.Drawing.Point(9, 257)
        GroupBox2.Name = "GroupBox2"
        GroupBox2.Size = New System.Drawing.Size(313, 60)
        GroupBox2.TabIndex = 3
        GroupBox2.TabStop = False
        GroupBox2.Text = "Formato do nome"
        '
        'JEscolhe_NivelEnsino_Turmas_EB031e
        '
        Me.BackColor = System.Drawing.Color.Empty
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Empty)
        Me.Controls.Add(GroupBox2)
        Me.Controls.Add(GroupBox4)
        Me.Controls.Add(GroupBox3)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(GroupBox1)
        Me.Controls.Add(GroupBox10)
        Me.Controls.Add(Me.gbFormato)
        Me.CustomTemplate = "PopUpMove PopUpMoveFundoBranco"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(333, 360)
        Me.StartPosition = Gizmox.WebGUI.Forms.FormStartPosition.CenterScreen
        Me.Text = "OPÇÕES IMPRESSÃO"
        GroupBox10.ResumeLayout(False)
        GroupBox1.ResumeLayout(False)
        GroupBox3.ResumeLayout(False)
        GroupBox4.ResumeLayout(False)
        Me.gbFormato.ResumeLayout(False)
        GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents btnSave As Gizmox.WebGUI.Forms.Button
    Private WithEvents rbtPDF As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtDoc As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents gbFormato As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents cmbNivel As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents cmbEscola As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Private WithEvents cmbFase As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents cmbTurmas As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents rbtnOmitido As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnCompleto As Gizmox.WebGUI.Forms.RadioButton
    Private WithEvents rbtnAbreviado As Gizmox.WebGUI.Forms.RadioButton
End Class
