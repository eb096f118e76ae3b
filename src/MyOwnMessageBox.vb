' A message form shows a possibly shortened message and keeps the full text, so the print button
' can build a report from the title and full text and send it as a PDF file.
Imports InovarServices
Imports Gizmox.WebGUI.Forms
Imports EnsinoBasico.Utils

Friend Class MyOwnMessageBox


    Dim _mensagemCompleta As String


    Public Sub SetTitle(ByVal title As String)
        Me.Text = title.ToUpper
    End Sub


    Public Sub SetMessage(ByVal message As String)

        _mensagemCompleta = message

        txtMsg.Text = TruncaTextoParaChrome(message, 2000)
        ' The print button is shown only when the displayed text is shorter than the stored
        ' message. Equal lengths mean nothing was cut.
        BtPrint.Visible = Not _mensagemCompleta.Length = txtMsg.Text.Length
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnOK.Click
        Me.Close()

        Me.Dispose()
    End Sub


    Private Sub BtPrint_Click(sender As Object, e As EventArgs) Handles BtPrint.Click
        Using stream = GeraRelatorioErros(Text, _mensagemCompleta)
            ' A new GUID names each file that is sent.
            Me.SendFile(stream, $"{Guid.NewGuid.ToString}.pdf")
        End Using

    End Sub
End Class
