' Collects three print options from checkboxes, closes the form and passes them, in this order, to
' the caller's PodeImprimir callback.
Imports GUICommuns.MensagensPerso
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Web

Public Class JEscolherDadosP016
    Inherits FormBase

    Public PodeImprimir As Action(Of Boolean, Boolean, Boolean)

    Private Sub BtImprimir_Click(sender As Object, e As EventArgs) Handles BtImprimir.Click
        Me.Close()
        If (PodeImprimir IsNot Nothing) Then
            PodeImprimir.Invoke(Me.CkbModulosX.Checked, Me.CkbAnoLetivo.Checked, Me.chkExcel.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Disposes on every close, including the close triggered by the print button.
    ''' </summary>
    Private Sub JEscolherDadosP016_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
