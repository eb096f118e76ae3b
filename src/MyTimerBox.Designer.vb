<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MyTimerBox
    Inherits InovarMais.Core.Web.FormBase

    'Form substitui o método Dispose para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Associação requerida pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pbTimer As Gizmox.WebGUI.Forms.ProgressBar
    Friend WithEvents btCancelar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents tmCountDown As Gizmox.WebGUI.Forms.Timer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.pbTimer = New Gizmox.WebGUI.Forms.ProgressBar()
        Me.btCancelar = New Gizmox.WebGUI.Forms.Button()
        Me.tmCountDown = New Gizmox.WebGUI.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'pbTimer
        '
        Me.pbTimer.Location = New System.Drawing.Point(10, 10)
        Me.pbTimer.Name = "pbTimer"
        Me.pbTimer.Size = New System.Drawing.Size(180, 20)
        Me.pbTimer.TabIndex = 0
        '
        'btCancelar
        '
        Me.btCancelar.CustomTemplate = "BTFlatFundoAzulClaro"
        Me.btCancelar.Location = New System.Drawing.Point(189, 10)
        Me.btCancelar.Name = "btCancelar"
        Me.btCancelar.Size = New System.Drawing.Size(60, 20)
        Me.btCancelar.TabIndex = 1
        Me.btCancelar.Text = "Cancelar"
        '
        'tmCountDown
        '
        Me.tmCountDown.Interval = 1000
        '
        'MyTimerBox
        '
        Me.Controls.Add(Me.btCancelar)
        Me.Controls.Add(Me.pbTimer)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(265, 40)
        Me.Text = "MyTimerBox"
        Me.RegisteredTimers = New Gizmox.WebGUI.Forms.Timer() {Me.tmCountDown}
        Me.ResumeLayout(False)

    End Sub

End Class
