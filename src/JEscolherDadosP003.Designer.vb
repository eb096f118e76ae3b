<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEscolherDadosP003
    Inherits InovarMais.Core.Web.FormBase

    'Required by the Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Form Designer
    'It can be modified using the Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkTodasOsModulos = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkModuloSeleccionado = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.chkExcel = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkImprimeDataImpressao = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkTodasDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkSoPositivas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ckTodasNotas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.chkMostraLivroFolha = New Gizmox.WebGUI.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(234, 260)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        '
        'CkTodasOsModulos
        '
        Me.CkTodasOsModulos.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkTodasOsModulos.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkTodasOsModulos.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasOsModulos.Location = New System.Drawing.Point(30, 57)
        Me.CkTodasOsModulos.Name = "CkTodasOsModulos"
        Me.CkTodasOsModulos.Size = New System.Drawing.Size(191, 24)
        Me.CkTodasOsModulos.TabIndex = 3
        Me.CkTodasOsModulos.Text = "Todos os módulos"
        '
        'CkModuloSeleccionado
        '
        Me.CkModuloSeleccionado.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkModuloSeleccionado.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkModuloSeleccionado.ForeColor = System.Drawing.Color.Blue
        Me.CkModuloSeleccionado.Location = New System.Drawing.Point(30, 87)
        Me.CkModuloSeleccionado.Name = "CkModuloSeleccionado"
        Me.CkModuloSeleccionado.Size = New System.Drawing.Size(191, 24)
        Me.CkModuloSeleccionado.TabIndex = 4
        Me.CkModuloSeleccionado.Text = "Módulo selecionado"
        '
        'chkExcel
        '
        Me.chkExcel.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkExcel.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkExcel.ForeColor = System.Drawing.Color.Blue
        Me.chkExcel.Location = New System.Drawing.Point(30, 201)
        Me.chkExcel.Name = "chkExcel"
        Me.chkExcel.Size = New System.Drawing.Size(191, 24)
        Me.chkExcel.TabIndex = 3
        Me.chkExcel.Text = "Imprimir em Excel"
        Me.ToolTip1.SetToolTip(Me.chkExcel, "Imprimir em Excel")
        '
        'chkImprimeDataImpressao
        '
        Me.chkImprimeDataImpressao.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkImprimeDataImpressao.Checked = True
        Me.chkImprimeDataImpressao.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkImprimeDataImpressao.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkImprimeDataImpressao.ForeColor = System.Drawing.Color.Blue
        Me.chkImprimeDataImpressao.Location = New System.Drawing.Point(30, 227)
        Me.chkImprimeDataImpressao.Name = "chkImprimeDataImpressao"
        Me.chkImprimeDataImpressao.Size = New System.Drawing.Size(191, 24)
        Me.chkImprimeDataImpressao.TabIndex = 3
        Me.chkImprimeDataImpressao.Text = "Mostrar data da impressão"
        Me.ToolTip1.SetToolTip(Me.chkImprimeDataImpressao, "Mostrar data da impressão")
        Me.chkImprimeDataImpressao.Visible = False
        '
        'chkTodasDisciplinas
        '
        Me.chkTodasDisciplinas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkTodasDisciplinas.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkTodasDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.chkTodasDisciplinas.Location = New System.Drawing.Point(30, 27)
        Me.chkTodasDisciplinas.Name = "chkTodasDisciplinas"
        Me.chkTodasDisciplinas.Size = New System.Drawing.Size(191, 24)
        Me.chkTodasDisciplinas.TabIndex = 3
        Me.chkTodasDisciplinas.Text = "Todas as disciplinas / módulos"
        '
        'CkSoPositivas
        '
        Me.CkSoPositivas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.CkSoPositivas.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.CkSoPositivas.ForeColor = System.Drawing.Color.Blue
        Me.CkSoPositivas.Location = New System.Drawing.Point(30, 117)
        Me.CkSoPositivas.Name = "CkSoPositivas"
        Me.CkSoPositivas.Size = New System.Drawing.Size(191, 24)
        Me.CkSoPositivas.TabIndex = 3
        Me.CkSoPositivas.Text = "Só notas positivas"
        '
        'ckTodasNotas
        '
        Me.ckTodasNotas.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ckTodasNotas.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.ckTodasNotas.ForeColor = System.Drawing.Color.Blue
        Me.ckTodasNotas.Location = New System.Drawing.Point(30, 146)
        Me.ckTodasNotas.Name = "ckTodasNotas"
        Me.ckTodasNotas.Size = New System.Drawing.Size(191, 24)
        Me.ckTodasNotas.TabIndex = 3
        Me.ckTodasNotas.Text = "Todos os resultados"
        '
        'chkMostraLivroFolha
        '
        Me.chkMostraLivroFolha.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkMostraLivroFolha.CustomTemplate = "TextoAEsquerdaDaCheckBox"
        Me.chkMostraLivroFolha.ForeColor = System.Drawing.Color.Blue
        Me.chkMostraLivroFolha.Location = New System.Drawing.Point(30, 174)
        Me.chkMostraLivroFolha.Name = "chkMostraLivroFolha"
        Me.chkMostraLivroFolha.Size = New System.Drawing.Size(191, 24)
        Me.chkMostraLivroFolha.TabIndex = 3
        Me.chkMostraLivroFolha.Text = "Mostrar Livro/Folha Termos"
        '
        'JEscolherDadosP003
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.chkImprimeDataImpressao)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.chkExcel)
        Me.Controls.Add(Me.chkTodasDisciplinas)
        Me.Controls.Add(Me.chkMostraLivroFolha)
        Me.Controls.Add(Me.ckTodasNotas)
        Me.Controls.Add(Me.CkSoPositivas)
        Me.Controls.Add(Me.CkModuloSeleccionado)
        Me.Controls.Add(Me.CkTodasOsModulos)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(265, 294)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkTodasOsModulos As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkModuloSeleccionado As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents CkSoPositivas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ckTodasNotas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkMostraLivroFolha As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkTodasDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkExcel As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents chkImprimeDataImpressao As Gizmox.WebGUI.Forms.CheckBox
End Class
