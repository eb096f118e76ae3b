''' <summary>
''' Copies whether the yes option is chosen into ComAverbamentos, never reports validation errors,
''' and lets OpcionalMethod preset the radio buttons from its first argument.
''' </summary>
Public Class PreImpressao_Averbamento
    Implements ImPrePrintable

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.ComAverbamentos = rbtSim.Checked
    End Sub

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        ' A missing or empty array leaves the radio buttons as they are; otherwise the first
        ' element, converted with CBool, selects yes or no.
        If param IsNot Nothing AndAlso param.Length <> 0 Then
            Me.rbtSim.Checked = CBool(param.First)
            Me.rbtNao.Checked = Not CBool(param.First)
        End If
    End Sub
End Class
