' Pop-up form for editing one reason text. PopulateForm fills the box, the dirty-warning helper
' tracks later edits, and the save button hands the text back through the Gravou event. Callers
' must handle Gravou to get the result, because the form closes and disposes itself before raising
' it.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common

Public Class JMotivo

    Public Event Gravou As Action(Of String)

    Dim dirtyWarning As New WarningOnDirty

    Public Sub PopulateForm(ByVal motivo As String)

        Me.Cursor = Cursors.WaitCursor

        ' Warnings are off while the box is filled, so loading the starting value is not taken as
        ' a user edit.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        Me.txtMotivo.Text = motivo

        dirtyWarning.SetWarningsToEnableTo(True)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub JMotivo_FormClosing(ByVal sender As Object, ByVal e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGravar.Click

        Dim motivoAtualizado As String = txtMotivo.Text

        ' An empty or whitespace-only box is refused and the pop-up stays open.
        If motivoAtualizado Is Nothing OrElse String.IsNullOrEmpty(motivoAtualizado.Trim()) Then
            MyMsg.W("Não indicou o motivo.")
            Return
        End If

        ' The form is gone before Gravou fires, so handlers get only the string, untrimmed, and
        ' should not reach into this form's controls.
        Me.Close()
        Me.Dispose()

        RaiseEvent Gravou(motivoAtualizado)

    End Sub

    Private Sub JMotivo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The save button is the control the helper warns through, and the whole form is watched
        ' for changes.
        dirtyWarning.SetWarningControl(btnGravar, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(New Gizmox.WebGUI.Forms.Control() {Me})
    End Sub
End Class
