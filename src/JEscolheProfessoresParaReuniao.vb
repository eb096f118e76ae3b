' Lists one row per subject-class record with its professor and a checkbox ticked by default;
' saving collects the ticked rows' records and passes them to EnviaProfessores after the form
' closes.
Imports System
Imports System.Collections.Generic
Imports System.Data.SqlClient
Imports i9.EntitiesHelper
Imports InovarServices.DALDTOs

Public Class JEscolheProfessoresParaReuniao
    ''' <summary>
    ''' Called once on save with the ticked records; if unset, the selection is dropped.
    ''' </summary>
    Public EnviaProfessores As Action(Of List(Of DTODisciplinasTurma))
#Region "Populate Form"
    Public Sub PopulateForm(ByVal l As List(Of DTODisciplinasTurma))
        Me.DGDisciplina.Clear()
        For Each l2 In l
            Me.DGDisciplina.Rows.Add(l2.Professor, True)
            ' Tag holds the record so save can return it directly.
            Me.DGDisciplina.LastRow.Tag = l2
        Next
        Me.DGDisciplina.Update()
    End Sub
#End Region

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Detached so Close does not also run the closing handler's Dispose.
        RemoveHandler Me.FormClosing, AddressOf JEscolheProfessoresParaReuniao_FormClosing
        Dim ListaProf As New List(Of DTODisciplinasTurma)
        For Each RowDG As Gizmox.WebGUI.Forms.DataGridViewRow In DGDisciplina.Rows
            If CBool(RowDG.Cells.Item(dgtAnulou.Name).Value) Then
                Dim Pf = TryCast(RowDG.Tag, DTODisciplinasTurma)
                ListaProf.Add(Pf)
            End If
        Next
        Me.Close()
        Me.Dispose()
        ' Runs after disposal, using only the already collected list.
        If EnviaProfessores IsNot Nothing Then
            EnviaProfessores(ListaProf)
        End If
    End Sub

    Private Sub JEscolheProfessoresParaReuniao_FormClosing(sender As Object, e As Gizmox.WebGUI.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Me.Dispose()
    End Sub
End Class
