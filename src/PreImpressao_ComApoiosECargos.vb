''' <summary>
''' A pre-print option panel that never reports bad data; Print copies whether rbtnSim is checked
''' into opcoes.ComApoiosECargos, and OpcionalMethod ignores its arguments.
''' </summary>
Public Class PreImpressao_ComApoiosECargos
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComApoiosECargos = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub

End Class
