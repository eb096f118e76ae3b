''' <summary>
''' Pre-print option that selects rbtnNao when it loads and, on Print, sets
''' PrePrintDTO.AgruparPorAnoEscolar to True only when rbtnSim is checked.
''' </summary>
Public Class PreImpressao_AgruparPorAnoEscolar
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.AgruparPorAnoEscolar = rbtnSim.Checked
    End Sub

    Private Sub PreImpressao_AgruparPorAnoEscolar_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' Starting on rbtnNao means grouping stays off unless the user picks rbtnSim.
        rbtnNao.Checked = True
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
