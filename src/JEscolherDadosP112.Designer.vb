<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP112
    Inherits InovarMais.Core.Web.FormBase

    'PowerPacks 10.3 - Dispose - geraEliminar
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'PowerPacks 10.3 - InitializeComponent - geraEliminar
    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.lstDisciplinas = New Gizmox.WebGUI.Forms.CheckedListBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.CkFaltasRecup = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkJuntarFaltasDisc = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodos = New Gizmox.WebGUI.Forms.CheckBox()
        Dim Label1 As Gizmox.WebGUI.Forms.Label
        Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.SuspendLayout()
        '
        'Label1
        '
        Label1.CustomTemplate = "TemporarioLegendas"
        Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label1.ForeColor = System.Drawing.Color.Blue
        Label1.Location = New System.Drawing.Point(27, 34)
        Label1.Name = "Label1"
        Label1.Size = New System.Drawing.Size(72, 19)
        Label1.TabIndex = 4
        Label1.Text = "Disciplinas:"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(322, 379)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 28)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'lstDisciplinas
        '
        Me.lstDisciplinas.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.DarkGray)
        Me.lstDisciplinas.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.lstDisciplinas.ForeColor = System.Drawing.Color.DimGray
        Me.lstDisciplinas.Location = New System.Drawing.Point(20, 57)
        Me.lstDisciplinas.Name = "lstDisciplinas"
        Me.lstDisciplinas.SelectionMode = Gizmox.WebGUI.Forms.SelectionMode.MultiExtended
        Me.lstDisciplinas.Size = New System.Drawing.Size(327, 228)
        Me.lstDisciplinas.TabIndex = 5
        '
        'CkFaltasRecup
        '
        Me.CkFaltasRecup.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkFaltasRecup.Checked = True
        Me.CkFaltasRecup.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.CkFaltasRecup.CustomTemplate = "TemporarioCheckBox"
        Me.CkFaltasRecup.ForeColor = System.Drawing.Color.Blue
        Me.CkFaltasRecup.Location = New System.Drawing.Point(19, 292)
        Me.CkFaltasRecup.Name = "CkFaltasRecup"
        Me.CkFaltasRecup.Size = New System.Drawing.Size(328, 24)
        Me.CkFaltasRecup.TabIndex = 4
        Me.CkFaltasRecup.Text = "Contabilizar faltas recuperadas no cálculo da percentagem"
        '
        'chkJuntarFaltasDisc
        '
        Me.chkJuntarFaltasDisc.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkJuntarFaltasDisc.CustomTemplate = "TemporarioCheckBox"
        Me.chkJuntarFaltasDisc.ForeColor = System.Drawing.Color.Blue
        Me.chkJuntarFaltasDisc.Location = New System.Drawing.Point(19, 316)
        Me.chkJuntarFaltasDisc.Name = "chkJuntarFaltasDisc"
        Me.chkJuntarFaltasDisc.Size = New System.Drawing.Size(328, 24)
        Me.chkJuntarFaltasDisc.TabIndex = 4
        Me.chkJuntarFaltasDisc.Text = "Contabilizar faltas disciplinares como faltas injustificadas"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TemporarioCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(20, 340)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(328, 24)
        Me.chkExcel.TabIndex = 4
        Me.chkExcel.Text = "Imprimir em excel"
        '
        'chkTodos
        '
        Me.chkTodos.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.chkTodos.CustomTemplate = "TemporarioCheckBox"
        Me.chkTodos.ForeColor = System.Drawing.Color.Blue
        Me.chkTodos.Location = New System.Drawing.Point(22, 33)
        Me.chkTodos.Name = "chkTodos"
        Me.chkTodos.Size = New System.Drawing.Size(20, 20)
        Me.chkTodos.TabIndex = 3
        Me.ToolTip1.SetToolTip(Me.chkTodos, "Marcar/Desmarcar aluno(s)")
        '
        'JEscolherDadosP112
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkTodos)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkJuntarFaltasDisc)
        Me.Controls.Add(Me.CkFaltasRecup)
        Me.Controls.Add(Me.lstDisciplinas)
        Me.Controls.Add(Label1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(373, 417)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents lstDisciplinas As Gizmox.WebGUI.Forms.CheckedListBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkFaltasRecup As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkJuntarFaltasDisc As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodos As Gizmox.WebGUI.Forms.CheckBox
End Class
