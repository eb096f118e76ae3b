' Shows buses in a grid with a checkbox column, lets the user tick rows one by one or all
' together, and returns the ticked codes through the SelecionouAutoCarros callback with a PDF or
' Excel format. PopulateForm must be called first so the grid has rows, each starting ticked. Both
' buttons reject an empty selection, then close and dispose the form before invoking the callback.
Imports System.Data.SqlClient
Imports InovarServices
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports System
Imports Gizmox.WebGUI.Common.Interfaces
Imports InovarMais.Core.Web
Imports InovarMais.Core.Shared
Imports InovarMais.Core

Public Class JEscolherAutocarros
    Inherits InovarMais.Core.Web.FormBase
    Public Sub PopulateForm(l As List(Of InovarServices.Transportes.AutocarroEscolar))
        LoadDataToLista(l)
    End Sub
    ''' <summary>
    ''' Clearing first makes repeated calls replace the rows rather than append; each row holds
    ''' code, designation and a ticked checkbox.
    ''' </summary>
    Public Sub LoadDataToLista(l As List(Of InovarServices.Transportes.AutocarroEscolar))
        Me.DGAlinea.Rows.Clear()
        For Each a In l
            Me.DGAlinea.Rows.Add(a.Codigo, a.Designacao, True)
        Next
        Me.DGAlinea.Update()
    End Sub

    ''' <summary>
    ''' Pushes the master checkbox state onto every row, overwriting any individual ticks.
    ''' </summary>
    Private Sub chkAtivo_CheckedChanged(sender As Object, e As EventArgs) Handles chkAtivo.CheckedChanged
        Dim val = chkAtivo.Checked
        For Each row As DataGridViewRow In Me.DGAlinea.Rows
            row.Cells(dgtAtivo.Name).Value = val
        Next
        Me.DGAlinea.Update()
    End Sub

    Private Sub BtGravar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtGravar.Click
        Dim lAuto = GetLAuto()
        If lAuto.Count = 0 Then MyMsg.W("Tem que selecionar pelo menos um autocarro.") : Return

        Me.Close()
        Me.Dispose()
        If SelecionouAutoCarros IsNot Nothing Then SelecionouAutoCarros.Invoke(New RetornoAutocarrosParaImpressao(lAuto, DownloadContentType.PDF))
    End Sub

    Private Sub JEscolherAutocarros_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub btnExcel_Click(sender As Object, e As EventArgs) Handles btnExcel.Click
        Dim lAuto = GetLAuto()
        If lAuto.Count = 0 Then MyMsg.W("Tem que selecionar pelo menos um autocarro.") : Return

        Me.Close()
        Me.Dispose()
        If SelecionouAutoCarros IsNot Nothing Then SelecionouAutoCarros.Invoke(New RetornoAutocarrosParaImpressao(lAuto, DownloadContentType.Excel))
    End Sub

    ''' <summary>
    ''' Takes the code from column 0 of each ticked row; Distinct drops repeats, so ticked codes A,
    ''' B, A give A, B.
    ''' </summary>
    Private Function GetLAuto() As List(Of String)
        Dim lAuto As New List(Of String)
        For Each row As DataGridViewRow In Me.DGAlinea.Rows
            Dim v = row.Cells(dgtAtivo.Name).Value
            If v = True Then
                lAuto.Add(row.Cells(0).Value)
            End If
        Next
        Return lAuto.Distinct().ToList()
    End Function

    ''' <summary>
    ''' The caller assigns this before the form closes; if it is Nothing, the selection is
    ''' discarded.
    ''' </summary>
    Public SelecionouAutoCarros As Action(Of RetornoAutocarrosParaImpressao)
End Class

''' <summary>
''' Carries the selected codes and the chosen download format to the callback.
''' </summary>
Public Class RetornoAutocarrosParaImpressao
    Public Property lAuto As List(Of String)
    Public Property DownloadContentType As DownloadContentType
    Public Sub New(_lAuto As List(Of String), _DownloadContentType As DownloadContentType)
        Me.lAuto = _lAuto
        Me.DownloadContentType = _DownloadContentType
    End Sub
End Class
