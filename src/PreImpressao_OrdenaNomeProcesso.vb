''' <summary>
''' Chooses the sort order for printing: Print writes TipoOrdenacao.Nome or TipoOrdenacao.Processo
''' into opcoes.OrdenaNomeProcesso, depending on which radio button is checked.
''' </summary>
Public Class PreImpressao_OrdenaNomeProcesso
    Implements ImPrePrintable

    Public Enum TipoOrdenacao
        Nome
        Processo
        Numero
    End Enum

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        ' No default is assigned here, so if neither button is checked, opcoes keeps whatever
        ' value it already had.
        If rbNome.Checked Then
            opcoes.OrdenaNomeProcesso = TipoOrdenacao.Nome
        End If
        If rbProcesso.Checked Then
            opcoes.OrdenaNomeProcesso = TipoOrdenacao.Processo
        End If
    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
