<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JEscolherDisciplina_Todas_SeleccionadaProfissional
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.BtImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.CkTodasAsDisciplinas = New Gizmox.WebGUI.Forms.CheckBox()
        Me.CkDisciplinaSeleccionada = New Gizmox.WebGUI.Forms.CheckBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.SuspendLayout()
        '
        'BtImprimir
        '
        Me.BtImprimir.Anchor = (CType((Gizmox.WebGUI.Forms.AnchorStyles.Bottom Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles))
        Me.BtImprimir.BackColor = System.Drawing.Color.White
        Me.BtImprimir.CustomTemplate = "BtImprime_Style"
        Me.BtImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtImprimir.ForeColor = System.Drawing.Color.Blue
        Me.BtImprimir.Location = New System.Drawing.Point(173, 74)
        Me.BtImprimir.Name = "BtImprimir"
        Me.BtImprimir.Size = New System.Drawing.Size(25, 25)
        Me.BtImprimir.TabIndex = 0
        Me.BtImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.BtImprimir, "Imprimir")
        Me.BtImprimir.Visible = False
        '
        'CkTodasAsDisciplinas
        '
        Me.CkTodasAsDisciplinas.CustomTemplate = "TemporarioCheckBox"
        Me.CkTodasAsDisciplinas.ForeColor = System.Drawing.Color.Blue
        Me.CkTodasAsDisciplinas.Location = New System.Drawing.Point(38, 9)
        Me.CkTodasAsDisciplinas.Name = "CkTodasAsDisciplinas"
        Me.CkTodasAsDisciplinas.Size = New System.Drawing.Size(157, 24)
        Me.CkTodasAsDisciplinas.TabIndex = 3
        Me.CkTodasAsDisciplinas.Text = "Todas as disciplinas"
        '
        'CkDisciplinaSeleccionada
        '
        Me.CkDisciplinaSeleccionada.CustomTemplate = "TemporarioCheckBox"
        Me.CkDisciplinaSeleccionada.ForeColor = System.Drawing.Color.Blue
        Me.CkDisciplinaSeleccionada.Location = New System.Drawing.Point(38, 40)
        Me.CkDisciplinaSeleccionada.Name = "CkDisciplinaSeleccionada"
        Me.CkDisciplinaSeleccionada.Size = New System.Drawing.Size(157, 24)
        Me.CkDisciplinaSeleccionada.TabIndex = 4
        Me.CkDisciplinaSeleccionada.Text = "Disciplinas selecionadas"
        '
        'JEscolherDisciplina_Todas_SeleccionadaProfissional
        '
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.Blue)
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(3)
        Me.Controls.Add(Me.BtImprimir)
        Me.Controls.Add(Me.CkDisciplinaSeleccionada)
        Me.Controls.Add(Me.CkTodasAsDisciplinas)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.None
        Me.Size = New System.Drawing.Size(235, 109)
        Me.Text = "SELECIONAR DADOS PARA A IMPRESSÃO"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents BtImprimir As Gizmox.WebGUI.Forms.Button
    Friend WithEvents CkTodasAsDisciplinas As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents CkDisciplinaSeleccionada As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
End Class
