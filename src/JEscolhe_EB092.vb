' Offers a combo built from a dictionary, turned into a table with Key and Value columns. The
' print button closes the form and reports the chosen row's key and value, plus the hours checkbox
' state, through Escolheu.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core


Public Class JEscolhe_EB092
    Inherits InovarMais.Core.Web.FormBase
    Public Event Escolheu As Action(Of Object, Object, Boolean)

    Public Sub PopulateForm(Of TKey, TValue)(dict As Dictionary(Of TKey, TValue), Optional titulo As String = "Mês")
        Cursor = Cursors.WaitCursor

        Text = titulo.ToUpper

        Gui.FillCombo(cmb, dict.ToDataTable, "Value", "Key")

        Cursor = Cursors.Default
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        ' With no selection, the form stays open and no event is raised.
        If cmb.SelectedItem Is Nothing Then
            MyMsg.W("Selecção inválida")
            Return
        End If

        Dim dr As DataRowView = cmb.SelectedItem

        Me.Close()
        Me.Dispose()
        RaiseEvent Escolheu(dr("Key"), dr("Value"), chkNumHoras.Checked)

    End Sub

    Private Sub JEscolhe_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
