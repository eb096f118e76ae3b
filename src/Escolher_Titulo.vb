' Dialog that asks for a title, warns and stays open on blank input, and otherwise closes and
' passes the trimmed title to EscolheuTitulo.
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms


Public Class Escolher_Titulo
    ''' <summary>
    ''' Optional callback; when Nothing, the chosen title is discarded.
    ''' </summary>
    Public EscolheuTitulo As Action(Of String)

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        If Trim(txtTitulo.Text) = "" Then
            MyMsg.W("Nome inválido.")
            Return
        End If
        Me.Close()
        Me.Dispose()
        If EscolheuTitulo IsNot Nothing Then EscolheuTitulo.Invoke(Trim(txtTitulo.Text))
    End Sub

    Private Sub Escolher_Titulo_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
