''' <summary>
''' Copies the free-text observations box into opcoes.Observacoes when Print runs; BadDataOn returns
''' an empty list, so this panel never reports bad data.
''' </summary>
Public Class PreImpressao_Observacoes
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.Observacoes = txtObservacoes.Text
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
