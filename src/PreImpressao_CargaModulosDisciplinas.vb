''' <summary>
''' Sets no validation rule. Print copies whether the modular radio button is checked into
''' CargaModulos, and OpcionalMethod does nothing.
''' </summary>
Public Class PreImpressao_CargaModulosDisciplinas
    Implements ImPrePrintable

    Public Function BadDataOn() As System.Collections.Generic.List(Of String) Implements ImPrePrintable.BadDataOn
        Dim Result As New List(Of String)

        Return Result
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.CargaModulos = rbtnModular.Checked
    End Sub

    Public Sub OpcionalMethod(ByVal param As Object()) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
