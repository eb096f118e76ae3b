<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class QJQuestionarioViewer
    Inherits InovarMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'viewer
        '
        Me.viewer = New QQuestionarioViewer()
        Me.viewer.AutoScroll = True
        Me.viewer.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.viewer.Location = New System.Drawing.Point(0, 0)
        Me.viewer.Name = "viewer"
        Me.viewer.Size = New System.Drawing.Size(802, 462)
        Me.viewer.TabIndex = 0
        '
        'QJQuestionarioViewer
        '
        Me.Controls.Add(Me.viewer)
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
        Me.Size = New System.Drawing.Size(813, 473)
        Me.Text = "QJQuestionarioViewer"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents viewer As QQuestionarioViewer
End Class
