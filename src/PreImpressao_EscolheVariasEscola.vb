' Lets the user pick several schools for a print. On Load, Fill puts one ListView1 item per
' ConfiguracaoAnoLectivo returned for the current application school, showing NomeEscola and
' keeping the configuration in Tag. cbAll checks or unchecks every item at once. Print then turns
' the checked items into the list stored in opcoes.VariasEscolas. BadDataOn always returns an
' empty list, so no selection, not even an empty one, is reported as a problem.
Imports Gizmox.WebGUI.Forms
Imports InovarServices.GLOBAL_.Escola.Agrupamento.DTO

Public Class PreImpressao_EscolheVariasEscola
    Implements ImPrePrintable

#Region "ImPrePrintable Members"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        Dim lista As New List(Of Integer)

        For Each item As ListViewItem In ListView1.Items
            If item.Checked = True Then
                ' Tag holds the configuration attached in Fill, which is where
                ' Pk_EscolaAgrupamento comes from.
                Dim config As ConfiguracaoAnoLectivo = TryCast(item.Tag, ConfiguracaoAnoLectivo)
                lista.Add(config.Pk_EscolaAgrupamento)
            End If
        Next

        ' The whole list is replaced: with nothing checked it becomes an empty list.
        opcoes.VariasEscolas = lista
    End Sub

#End Region

    Private Sub PreImpressao_Docentes_Load(sender As Object, _
                                           e As EventArgs) Handles MyBase.Load
        Fill()
    End Sub

    Private Sub Fill()
        ' Items are appended without clearing ListView1, and this runs once, from Load.
        For Each e As ConfiguracaoAnoLectivo In New InovarServices.GLOBAL_.EscolaService().DaListaEscolaAgrupamento(ApplicationHelper.GetFromApplication.Escola.ID, True)
            Dim listitem As New ListViewItem
            listitem.Text = e.NomeEscola
            listitem.Tag = e
            ListView1.Items.Add(listitem)
        Next
    End Sub

#Region "ImPrePrintable Members"

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

    Private Sub cbAll_CheckedChanged(sender As Object, e As EventArgs) Handles cbAll.CheckedChanged
        Dim state As Boolean = cbAll.Checked

        For Each item As ListViewItem In ListView1.Items
            item.Checked = state
            item.Update()
        Next
        ListView1.Update()
    End Sub

#End Region

End Class
