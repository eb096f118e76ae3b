''' <summary>
''' Dialog that closes itself when the print button is clicked, then passes the two checkbox states
''' to the PodeImprimir callback, if the caller assigned one.
''' </summary>
Public Class JEscolherDadosP053
    Inherits InovarMais.Core.Web.FormBase

    Public PodeImprimir As Action(Of Boolean, Boolean)

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Dispose()
        Close()

        PodeImprimir?.Invoke(chkFaltasRecuperadas.Checked, chkTodasTurmas.Checked)
    End Sub

    Sub PopulateForm()

    End Sub

    Private Sub BtFechar_Click(sender As Object, e As EventArgs)
        Dispose()
        Close()
    End Sub
End Class
