' Checks that a yes or no choice about filled-in PDAs was made, and passes that choice to the
' print options as a Boolean.
Imports InovarMais.Core.Shared

Public Class PreImpressao_PDAs

    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim itens As New List(Of String)

        If (Not rbtnNao.Checked AndAlso Not rbtnSim.Checked) Then
            itens.Add("Tem que selecionar se pretende, ou não, as PDAs preenchidas.")
        End If

        Return itens
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' Only the yes button is read, so any other state maps to False.
        opcoes.PDAsPreenchidas = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub

End Class
