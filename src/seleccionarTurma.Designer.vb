<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SeleccionarTurma
    Inherits InovarMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.gbTurmasSingle = New Gizmox.WebGUI.Forms.GroupBox
        Me.cmbTurmas = New Gizmox.WebGUI.Forms.ComboBox
        Me.gbAnos = New Gizmox.WebGUI.Forms.GroupBox
        Me.cbxAnos = New Gizmox.WebGUI.Forms.ComboBox
        Me.gbEscolas = New Gizmox.WebGUI.Forms.GroupBox
        Me.cbxEscolas = New Gizmox.WebGUI.Forms.ComboBox
        Dim pnlContainer As Gizmox.WebGUI.Forms.Panel
        pnlContainer = New Gizmox.WebGUI.Forms.Panel
        pnlContainer.SuspendLayout()
        Me.gbTurmasSingle.SuspendLayout()
        Me.gbAnos.SuspendLayout()
        Me.gbEscolas.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlContainer
        '
        pnlContainer.Controls.Add(Me.gbTurmasSingle)
        pnlContainer.Controls.Add(Me.gbAnos)
        pnlContainer.Controls.Add(Me.gbEscolas)
        pnlContainer.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        pnlContainer.Location = New System.Drawing.Point(0, 0)
        pnlContainer.Name = "pnlContainer"
        pnlContainer.Size = New System.Drawing.Size(272, 164)
        pnlContainer.TabIndex = 0
        '
        'gbTurmasSingle
        '
        Me.gbTurmasSingle.Controls.Add(Me.cmbTurmas)
        Me.gbTurmasSingle.CustomTemplate = "TemporarioTitulo"
        Me.gbTurmasSingle.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.gbTurmasSingle.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbTurmasSingle.Location = New System.Drawing.Point(0, 104)
        Me.gbTurmasSingle.Name = "gbTurmasSingle"
        Me.gbTurmasSingle.Size = New System.Drawing.Size(272, 51)
        Me.gbTurmasSingle.TabIndex = 3
        Me.gbTurmasSingle.TabStop = False
        Me.gbTurmasSingle.Text = "Selecione a turma"
        '
        'cmbTurmas
        '
        Me.cmbTurmas.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cmbTurmas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Flat
        Me.cmbTurmas.CustomTemplate = "TemporarioComboBox"
        Me.cmbTurmas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbTurmas.FormattingEnabled = True
        Me.cmbTurmas.Location = New System.Drawing.Point(7, 18)
        Me.cmbTurmas.MinimumSize = New System.Drawing.Size(236, 21)
        Me.cmbTurmas.Name = "cmbTurmas"
        Me.cmbTurmas.Size = New System.Drawing.Size(258, 21)
        Me.cmbTurmas.TabIndex = 0
        '
        'gbAnos
        '
        Me.gbAnos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.gbAnos.Controls.Add(Me.cbxAnos)
        Me.gbAnos.CustomTemplate = "TemporarioTitulo"
        Me.gbAnos.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.gbAnos.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbAnos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbAnos.Location = New System.Drawing.Point(0, 52)
        Me.gbAnos.MinimumSize = New System.Drawing.Size(250, 52)
        Me.gbAnos.Name = "gbAnos"
        Me.gbAnos.Size = New System.Drawing.Size(272, 52)
        Me.gbAnos.TabIndex = 1
        Me.gbAnos.TabStop = False
        Me.gbAnos.Text = "Selecione o ano"
        '
        'cbxAnos
        '
        Me.cbxAnos.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cbxAnos.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Flat
        Me.cbxAnos.CustomTemplate = "TemporarioComboBox"
        Me.cbxAnos.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxAnos.FormattingEnabled = True
        Me.cbxAnos.Location = New System.Drawing.Point(8, 17)
        Me.cbxAnos.MinimumSize = New System.Drawing.Size(236, 21)
        Me.cbxAnos.Name = "cbxAnos"
        Me.cbxAnos.Size = New System.Drawing.Size(258, 21)
        Me.cbxAnos.TabIndex = 0
        '
        'gbEscolas
        '
        Me.gbEscolas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.gbEscolas.Controls.Add(Me.cbxEscolas)
        Me.gbEscolas.CustomTemplate = "TemporarioTitulo"
        Me.gbEscolas.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.gbEscolas.FlatStyle = Gizmox.WebGUI.Forms.FlatStyle.Flat
        Me.gbEscolas.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbEscolas.Location = New System.Drawing.Point(0, 0)
        Me.gbEscolas.MinimumSize = New System.Drawing.Size(250, 52)
        Me.gbEscolas.Name = "gbEscolas"
        Me.gbEscolas.Size = New System.Drawing.Size(272, 52)
        Me.gbEscolas.TabIndex = 0
        Me.gbEscolas.TabStop = False
        Me.gbEscolas.Text = "Selecione a escola"
        '
        'cbxEscolas
        '
        Me.cbxEscolas.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Left) _
                    Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.cbxEscolas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Flat
        Me.cbxEscolas.CustomTemplate = "TemporarioComboBox"
        Me.cbxEscolas.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cbxEscolas.FormattingEnabled = True
        Me.cbxEscolas.Location = New System.Drawing.Point(8, 17)
        Me.cbxEscolas.MinimumSize = New System.Drawing.Size(236, 21)
        Me.cbxEscolas.Name = "cbxEscolas"
        Me.cbxEscolas.Size = New System.Drawing.Size(258, 21)
        Me.cbxEscolas.TabIndex = 0
        '
        'SeleccionarTurma
        '
        Me.Controls.Add(pnlContainer)
        Me.Size = New System.Drawing.Size(272, 164)
        pnlContainer.ResumeLayout(False)
        Me.gbTurmasSingle.ResumeLayout(False)
        Me.gbAnos.ResumeLayout(False)
        Me.gbEscolas.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Private WithEvents gbEscolas As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents cbxEscolas As Gizmox.WebGUI.Forms.ComboBox
    Private WithEvents gbAnos As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents cbxAnos As Gizmox.WebGUI.Forms.ComboBox
    Friend WithEvents gbTurmasSingle As Gizmox.WebGUI.Forms.GroupBox
    Private WithEvents cmbTurmas As Gizmox.WebGUI.Forms.ComboBox

End Class
