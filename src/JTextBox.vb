' A text-entry form is filled by Populate or PopulateForSingleLine, which store a callback; the
' confirm button passes the box's current text to that callback and then closes the form.
Imports Gizmox.WebGUI.Forms

Public Class JTextBox

    Dim _onConfirm As Action(Of String)
    Public Sub Populate(title As String, text As String, onConfirm As Action(Of String), Optional multiLine As Boolean = True)
        Me.Text = title
        txt.Text = text
        _onConfirm = onConfirm
        txt.Multiline = multiLine
    End Sub

    Public Sub PopulateForSingleLine(title As String, text As String, onConfirm As Action(Of String))
        Me.Text = title
        txt.Text = text
        _onConfirm = onConfirm
        txt.Multiline = False
        Me.Height = 70
    End Sub

    Private Sub btnConfirm_Click(sender As Object, e As EventArgs) Handles btnConfirm.Click
        If _onConfirm IsNot Nothing Then
            _onConfirm(txt.Text)
        End If
        ' The form closes even when no callback was stored.
        Me.Close()
    End Sub

End Class
