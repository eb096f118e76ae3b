''' <summary>
''' Stores in opcoes.ComAcoesDisciplinares whether rbtnSim is checked, so any other state, including
''' no selection at all, stores False; it never reports bad data.
''' </summary>
Public Class PreImpressao_ObservacoesComAcoesDisciplinares
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComAcoesDisciplinares = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
