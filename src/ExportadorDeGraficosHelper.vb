' Turns the chart points held in SessionHelperGraficosTelerik.DataSource into an .xlsx workbook,
' and picks its file name from the current chart title. GetExcelByteArray pivots the points into a
' table with one row per distinct NameField and one numeric column per distinct SerieName.
' GetNomeExcel supplies the matching download name. Both read shared session state, so they
' reflect whatever chart data was stored there.
Imports System.Data.OleDb
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Hashtables

Imports InovarMais.Core.Extensions.Files
Imports InovarMais.Core.Extensions.Lists
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports SubSonic

Public Class ExportadorDeGraficosHelper

    Public Sub New()
    End Sub

    Public Function GetExcelByteArray(Optional ignoraFiltroZeros As Boolean = False) As Byte()
        ' A Nothing or empty source returns Nothing rather than an empty workbook, so callers have
        ' to check the result.
        If SessionHelperGraficosTelerik.DataSource Is Nothing Then
            Return Nothing
        End If

        If Not SessionHelperGraficosTelerik.DataSource.Any Then
            Return Nothing
        End If


        Dim dssm As List(Of SessionHelperGraficosTelerik.DataSourceItem) = SessionHelperGraficosTelerik.DataSource

        ' By default, points flagged IsEmpty are dropped before the row and column names are
        ' collected. Passing ignoraFiltroZeros as True keeps them.
        If Not ignoraFiltroZeros Then
            dssm = dssm.Where(Function(x) Not x.IsEmpty).ToList
        End If

        Dim didseries As IEnumerable(Of String) = dssm.Select(Function(x) x.SerieName).Distinct

        Dim dt As New DataTable

        ' The first column, titled with a single space, holds the row labels taken from NameField.
        dt.Columns.Add(" ", GetType(String))

        For Each serie As String In didseries
            dt.Columns.Add(serie, GetType(Double))
        Next

        dt.AcceptChanges()

        Dim didnames As IEnumerable(Of String) = dssm.Select(Function(x) x.NameField).Distinct

        ' For example, points (A,S1,5), (A,S2,7) and (B,S1,3) give columns S1 and S2, with row A
        ' holding 5 and 7 and row B holding 3 and DBNull.
        For Each nameField As String In didnames
            Dim cn As String = nameField
            Dim l As New List(Of Object)
            l.Add(cn)
            For Each serie As String In didseries
                Dim cs = serie
                ' The match is searched in the whole DataSource, not in the filtered dssm list.
                Dim dsmItem = SessionHelperGraficosTelerik.DataSource.Find(Function(x) x.NameField = cn And x.SerieName = cs)
                If dsmItem Is Nothing Then
                    l.Add(DBNull.Value)
                    Continue For
                End If

                ' Only the first value in the match's DataFileds becomes the cell.
                l.Add(dsmItem.DataFileds.First)
            Next
            dt.Rows.Add(l.ToArray)
        Next

        Return dt.ExportToNewXLSXByteArrayExcel(False, "")

    End Function

    Public Function GetNomeExcel() As String

        ' A Nothing or empty title falls back to Dados.xlsx. Otherwise the title is used as is, so
        ' a title of Notas gives Notas.xlsx.
        If (SessionHelperGraficosTelerik.CurrentChartTitle Is Nothing) OrElse SessionHelperGraficosTelerik.CurrentChartTitle = "" Then
            Return "Dados.xlsx"
        End If
        Return SessionHelperGraficosTelerik.CurrentChartTitle & ".xlsx"
    End Function

End Class
