' A selection dialog that lists a dictionary's entries in a combo box. Pressing the button raises
' Escolheu with the chosen entry's key and value, detaches every subscriber and closes the form.
Imports Gizmox.WebGUI.Forms

Public Class JEscolhe
    Inherits InovarMais.Core.Web.FormBase

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' The dictionary becomes a table whose Value column is shown and whose Key column is carried
    ''' along. The title defaults to "Mês" and is shown in upper case.
    ''' </summary>
    Public Overloads Sub PopulateForm(Of TKey, TValue)(ByVal dict As Dictionary(Of TKey, TValue), Optional ByVal titulo As String = "Mês")
        Cursor = Cursors.WaitCursor

        Text = titulo.ToUpper
        cmb.FillCombo(dict.ToDataTable, "Value", "Key")

        Cursor = Cursors.Default
    End Sub

    Public Event Escolheu(key As Object, value As Object)

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        If cmb.SelectedItem Is Nothing Then
            MyMsg.W("Selecção inválida")
            Exit Sub
        End If

        ' Each item is a row of that table, so its Key and Value columns give back the original
        ' dictionary pair.
        Dim item As DataRowView = DirectCast(cmb.SelectedItem, DataRowView)
        RaiseEvent Escolheu(item.Item("Key"), item.Item("Value"))
        DisposeHandlers()
        Close()
        Dispose()
    End Sub

    Private Sub DisposeHandlers()
        If EscolheuEvent IsNot Nothing Then
            ' GetInvocationList returns a separate array, so handlers can be removed inside the
            ' loop without changing what is being enumerated.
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
