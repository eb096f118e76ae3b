''' <summary>
''' Option panel whose BadDataOn always returns an empty list; Print sets MostraAssinaturas to true
''' only when rbtnSim is checked, and to false otherwise.
''' </summary>
Public Class PreImpressao_MostraAssinaturas
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.MostraAssinaturas = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
