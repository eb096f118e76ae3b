' Offers the choice of including the AssinaturaEncEdc signature before printing. BadDataOn rejects
' a missing choice, Print copies the Sim button into the options object, and the load handler and
' OpcionalMethod preset the buttons.
Imports Gizmox.WebGUI.Forms
Imports InovarServices

Public Class PreImpressao_AssEncEdc
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim lista = New Generic.List(Of String)
        ' Adds one message only when neither button is checked. An empty list means the choice is
        ' valid.
        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then lista.Add("Tem que selecionar se pretende, ou não, a assinatura do encarregado de educação.")
        Return lista
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.AssinaturaEncEdc = rbtnSim.Checked
    End Sub

    Private Sub PreImpressao_Cargos_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Defaults to Não only when nothing is already selected, so a choice made before load is
        ' kept.
        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then rbtnNao.Checked = True
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param.HasItems Then
            ' A Boolean first item sets the buttons.
            If param.Length > 0 AndAlso param(0).GetType Is GetType(Boolean) Then
                ' Both buttons are set from the value, so exactly one of Sim or Não ends
                ' up picked.
                rbtnSim.Checked = CBool(param(0))
                rbtnNao.Checked = Not CBool(param(0))
            Else
                ' Falls back to Não when the array is empty or its first item is not a Boolean.
                rbtnNao.Checked = True
            End If
        End If
    End Sub
End Class
