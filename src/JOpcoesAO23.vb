' Gathers the ticked checkbox labels, an output format and the entered details, closes the form,
' then passes everything to the caller's PassaInformacao callback.
Imports InovarMais.Core.Shared
Public Class JOpcoesAO23

    ''' <summary>
    ''' Arguments arrive in this order: checked labels, observations, planned date, format,
    ''' txtParentesco text, txtNome text.
    ''' </summary>
    Public PassaInformacao As Action(Of List(Of String), String, DateTime, DownloadContentType, String, String)

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Dim lst As List(Of String)
        lst = New List(Of String)
        If ckbBoletimTransferencia.Checked Then lst.Add(ckbBoletimTransferencia.Text)
        If ckbCertFreq.Checked Then lst.Add(ckbCertFreq.Text)
        If ckbCertMatricula.Checked Then lst.Add(ckbCertMatricula.Text)
        If ckbRegistoAvaliacao.Checked Then lst.Add(ckbRegistoAvaliacao.Text)

        ' Defaults to Pdf. Word is chosen only when rbtDoc is checked.
        Dim tipo As DownloadContentType = DownloadContentType.Pdf
        If rbtDoc.Checked Then tipo = DownloadContentType.Word

        Me.Close()
        Me.Dispose()
        ' If the caller assigned no callback, the selections are simply dropped.
        If PassaInformacao IsNot Nothing Then
            PassaInformacao(lst, txtObservacoes.Text, dtpDataPrevista.Value, tipo, txtParentesco.Text, txtNome.Text)
        End If

    End Sub
End Class
