' Lets the user pick two print options and passes them to the caller's callback; closing the form
' without clicking print disposes it and skips the callback.
Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources

Public Class JImprimeEB121
    Inherits FormBase


    Public OpccoesEscolhidas As System.Action(Of Boolean, Boolean)

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub btImprimir_Click(sender As Object, e As EventArgs) Handles btImprimir.Click
        ' Unhooked so that closing here skips the handler's own Dispose; disposal is done
        ' explicitly below.
        RemoveHandler Me.FormClosing, AddressOf JImprimeEB121_FormClosing
        Dim imprimeTodos As Boolean = Me.cbxImprimeTodos.Checked
        Dim imprimeDocs As Boolean = Me.cbxImprimeDocs.Checked
        Me.Close()
        Me.Dispose()

        If (OpccoesEscolhidas IsNot Nothing) Then
            OpccoesEscolhidas(imprimeTodos, imprimeDocs)
        End If


    End Sub

    Private Sub JImprimeEB121_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub
End Class
