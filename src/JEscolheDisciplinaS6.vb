' Lets the user tick which disciplines to print, then closes the form and raises PassaLista with
' only the ticked items. PopulateForm fills one grid row per item and keeps the item in the row's
' Tag, so the print handler maps each checked row back to its original object and marks it
' selected before passing it on.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarServices.DALDTOs

Public Class JEscolheDisciplinaS6
    Inherits InovarMais.Core.Web.FormBase
    Public Event PassaLista As Action(Of List(Of DTODisciplinaImpressaoS6))

    Private dirtyWarning As New WarningOnDirty
    Public Sub PopulateForm(lista As List(Of DTODisciplinaImpressaoS6))
        ' Warnings are switched off while rows are added so that filling the grid is not treated
        ' as an edit, and they are switched back on at the end.
        dirtyWarning.SetWarningsToEnableTo(False)
        dirtyWarning.SetOriginalWarningControlTemplate()

        DGDisciplina.Clear()

        For Each item In lista
            Dim descr = item.NomeExtenso
            If item.Ingresso Then descr += " (Ingresso)"
            DGDisciplina.Rows.Add(descr, item.DisciplinaSelecionada)

            DGDisciplina.LastRow.Tag = item
        Next

        dirtyWarning.SetWarningsToEnableTo(True)
    End Sub

    Private Sub btGravar_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        Dim listaResult As New List(Of DTODisciplinaImpressaoS6)

        For Each row As DataGridViewRow In DGDisciplina.Rows
            If row.Cells(dgtImprimir.Name).Value Then
                Dim dir As DTODisciplinaImpressaoS6 = row.Tag
                dir.DisciplinaSelecionada = True
                listaResult.Add(dir)
            End If
        Next

        Me.Close()
        Me.Dispose()
        ' The event is raised after Close and Dispose, so handlers receive the list once the form
        ' is already gone.
        RaiseEvent PassaLista(listaResult)

    End Sub

    Private Sub JEscolheDisciplinaS6_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub JEscolheDisciplinaS6_Load(sender As Object, e As EventArgs) Handles Me.Load
        dirtyWarning.SetWarningControl(btImprimir, True)
        dirtyWarning.SetControlsToHandlerWhenDirty(Me)
    End Sub
End Class
