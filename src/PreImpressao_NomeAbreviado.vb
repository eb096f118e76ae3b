''' <summary>
''' Passes a yes/no choice into NomeAbreviado on Print and never reports bad data; OpcionalMethod
''' forces the "no" option when its first parameter is False.
''' </summary>
Public Class PreImpressao_NomeAbreviado
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.NomeAbreviado = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        If param Is Nothing OrElse param.Length = 0 Then Exit Sub

        Dim show As Boolean = param.First
        If Not show Then rbtnNao.Checked = True
    End Sub

End Class
