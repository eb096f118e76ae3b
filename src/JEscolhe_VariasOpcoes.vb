' Presents integer-keyed text options as a checklist with every item pre-checked, and returns the
' checked ones through a callback. PopulateForm must run first to bind the data. The save button
' then rebuilds a dictionary from the checked rows, closes and disposes the form, and invokes
' EscolheuOpcoes.
Imports InovarMais.Core
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarDestaques.Extensions
Imports System.Collections.Generic

Public Class JEscolhe_VariasOpcoes
    Inherits InovarMais.Core.Web.FormBase
    Public EscolheuOpcoes As Action(Of Dictionary(Of Integer, String))
    Public Sub PopulateForm(ByVal data As Dictionary(Of Integer, String), ByVal title As String)
        Dim dt As DataTable = data.ToDataTable()
        clb.DataSource = dt
        clb.DisplayMember = "Value"
        ' These Key and Value column names must match the ones btnSave_Click reads from each
        ' DataRowView.
        clb.ValueMember = "Key"
        For i As Int32 = 0 To clb.Items.Count - 1
            clb.SetItemChecked(i, True)
        Next

        gb.Text = title
    End Sub
    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        Dim valuesSelected As New Dictionary(Of Integer, String)

        For i As Int32 = 0 To clb.Items.Count - 1
            If clb.GetItemChecked(i) Then
                Dim drv As DataRowView = clb.Items(i)
                valuesSelected(drv("Key")) = drv("Value")
            End If
        Next

        Me.Close()
        Me.Dispose()

        ' The callback runs after the form is disposed, so it gets only the dictionary built
        ' above.
        If EscolheuOpcoes IsNot Nothing Then
            EscolheuOpcoes.Invoke(valuesSelected)
        End If
    End Sub

    Private Sub JEscolhe_VariasOpcoes_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

End Class
