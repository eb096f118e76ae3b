''' <summary>
''' A pre-print option panel with no validation errors; Print sets opcoes.FinalECTPAF from
''' rbtnSim.Checked, and OpcionalMethod does nothing.
''' </summary>
Public Class PreImpressao_ComECTPAF
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.FinalECTPAF = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
