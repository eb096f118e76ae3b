''' <summary>
''' A pre-print option control for the PrePrintDTO's MudancaDeEscola flag. BadDataOn returns one
''' message when neither rbtnSim nor rbtnNao is checked, and an empty list otherwise. Print copies
''' rbtnSim.Checked, so a pair with neither checked would write False. OpcionalMethod does nothing.
''' </summary>
Public Class PreImpressao_MudancaEscola
    Implements ImPrePrintable

#Region "Methods"

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn

        Dim ValidationMessages As New List(Of String)

        If Not rbtnNao.Checked AndAlso Not rbtnSim.Checked Then
            ValidationMessages.Add("Tem que selecionar se pretende que a impressão contenha, ou não, a possibilidade de mudança de escola.")
        End If


        Return ValidationMessages

    End Function

#End Region

#Region "Methods"

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.MudancaDeEscola = rbtnSim.Checked
    End Sub


#End Region

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        'NOTHING
    End Sub
End Class
