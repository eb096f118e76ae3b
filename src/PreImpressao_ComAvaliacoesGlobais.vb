''' <summary>
''' Never rejects input. Print sets ComAvaliacoesGlobais from the yes radio button, so any other
''' choice yields False, and OpcionalMethod does nothing.
''' </summary>
Public Class PreImpressao_ComAvaliacoesGlobais
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim Result As New List(Of String)

        Return Result
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComAvaliacoesGlobais = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
