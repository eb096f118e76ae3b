' Turns the sort choice made on three radio buttons into a TipoOrdenacao value written onto the
' shared print options; it reports no validation problems, so it never blocks printing.
Imports InovarMais.Core.Shared

Public Class PreImpressao_OrdenaNomeProcessoNumero
    Implements ImPrePrintable

    Public Enum TipoOrdenacao
        Nome
        Processo
        Numero
    End Enum

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Return New List(Of String)
    End Function

    ''' <summary>
    ''' If no button is checked, the option keeps whatever value it already had.
    ''' </summary>
    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print

        If (rbNome.Checked) Then
            opcoes.OrdenaNomeProcessoNumero = TipoOrdenacao.Nome
        End If

        If (rbNumero.Checked) Then
            opcoes.OrdenaNomeProcessoNumero = TipoOrdenacao.Numero
        End If

        If (rbProcesso.Checked) Then
            opcoes.OrdenaNomeProcessoNumero = TipoOrdenacao.Processo
        End If

    End Sub

    Public Sub OpcionalMethod(ByVal param() As Object) Implements ImPrePrintable.OpcionalMethod
    End Sub
End Class
