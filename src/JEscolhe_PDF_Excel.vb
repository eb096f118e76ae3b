' A chooser like JEscolhe that also asks for an output format. The button requires both a selected
' item and one of the Excel or PDF radio buttons. It then raises Escolheu with the key, value and
' format, removes all handlers and closes the form.
Imports Gizmox.WebGUI.Forms

Public Class JEscolhe_PDF_Excel
    Inherits InovarMais.Core.Web.FormBase

    Public Sub New()
        InitializeComponent()
    End Sub

    Public Overloads Sub PopulateForm(Of TKey, TValue)(ByVal dict As Dictionary(Of TKey, TValue), Optional ByVal titulo As String = "Mês")
        Cursor = Cursors.WaitCursor

        Text = titulo.ToUpper
        cmb.FillCombo(dict.ToDataTable, "Value", "Key")

        Cursor = Cursors.Default
    End Sub

    Public Event Escolheu(key As Object, value As Object, formato As InovarMais.Core.Shared.DownloadContentType)

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        If cmb.SelectedItem Is Nothing Then
            MyMsg.W("Selecção inválida")
            Exit Sub
        End If

        ' This check comes before building the format, so reaching the next step means at least
        ' one option is checked.
        If Not rbtExcel.Checked AndAlso Not rbtPDF.Checked Then
            MyMsg.W("Tem que selecionar um formato.")
            Exit Sub
        End If


        ' PDF is the default and Excel overrides it, so Excel takes precedence if it is checked.
        Dim formato As InovarMais.Core.Shared.DownloadContentType = InovarMais.Core.Shared.DownloadContentType.Pdf
        If rbtExcel.Checked Then formato = InovarMais.Core.Shared.DownloadContentType.Excel


        Dim item As DataRowView = DirectCast(cmb.SelectedItem, DataRowView)
        ' Subscribers run before the form closes, while it is still open.
        RaiseEvent Escolheu(item.Item("Key"), item.Item("Value"), formato)
        DisposeHandlers()
        Close()
        Dispose()
    End Sub

    Private Sub DisposeHandlers()
        If EscolheuEvent IsNot Nothing Then
            ' The loop walks a separate handler array, so RemoveHandler can detach each delegate
            ' during the loop.
            For Each d In EscolheuEvent.GetInvocationList
                RemoveHandler Escolheu, d
            Next
        End If
    End Sub

    Private Sub JEscolhe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Dispose()
        DisposeHandlers()
    End Sub
End Class
