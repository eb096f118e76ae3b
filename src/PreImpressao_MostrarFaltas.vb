' Passes a yes/no choice into the print options: Print copies whether rbtnSim is checked into
' MostraFaltasPautas, and BadDataOn always returns an empty list.
Imports InovarMais.Core.Pedagogico.Legacy.BLL
Imports InovarMais.Core.print
Imports InovarMais.Core.DTO

Public Class PreImpressao_MostrarFaltas
    Implements ImPrePrintable

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.MostraFaltasPautas = rbtnSim.Checked
    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod

    End Sub
End Class
