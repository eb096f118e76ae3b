''' <summary>
''' Pre-print option whose Print sets PrePrintDTO.Alineas to whether rbtnSim is checked; BadDataOn
''' always returns an empty list and OpcionalMethod does nothing.
''' </summary>
Public Class PreImpressao_Alineas
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Alineas = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
