' Collects a report kind, an output format and observation text from radio buttons and a text box,
' closes the form, then passes all three to the Opcoes callback when one is set.
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoSecundario.Impressao

Partial Public Class JOpcoesS26
    Inherits InovarMais.Core.Web.FormBase

    Public Opcoes As Action(Of InovarServices.EnsinoSecundario.Impressao.S26.Tipo, String, DownloadContentType)

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        ' If no format button is checked, formato keeps its default value.
        Dim formato As DownloadContentType
        If rbtExcel.Checked Then formato = DownloadContentType.Excel
        If rbtDoc.Checked Then formato = DownloadContentType.Word
        If rbtPDF.Checked Then formato = DownloadContentType.Pdf

        ' With no kind button checked, tipo likewise stays at its default value.
        Dim tipo As InovarServices.EnsinoSecundario.Impressao.S26.Tipo
        If rbtEntidade.Checked Then tipo = InovarServices.EnsinoSecundario.Impressao.S26.Tipo.EntidadeClassificacao
        If rbtHoras.Checked Then tipo = InovarServices.EnsinoSecundario.Impressao.S26.Tipo.MapaHoras

        Me.Close()

        Me.Dispose()

        If Opcoes IsNot Nothing Then
            Opcoes.Invoke(tipo, Me.txtObservacoes.Text, formato)
        End If

    End Sub

End Class
