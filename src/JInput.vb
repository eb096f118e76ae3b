''' <summary>
''' Closes and disposes itself when the button is clicked, then passes the text box contents to
''' CodigoSubmetido if it is set.
''' </summary>
Public Class JInput

    Public CodigoSubmetido As Action(Of String)

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
        Me.Dispose()
        If Not CodigoSubmetido Is Nothing Then
            CodigoSubmetido(TextBox1.Text)
        End If
    End Sub
End Class
