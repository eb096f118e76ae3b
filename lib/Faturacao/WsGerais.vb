Imports InovarMais.Core
Imports InovarMais.Core.Shared

Namespace Faturacao.ExternalServices.WebServiceFaturacao

    ''' <summary>
    ''' The invoicing service's general questions, answered from table faturacao_acesso (one row per
    ''' school NIF that has the invoicing menu, with its active flag).
    ''' </summary>
    Public Class WsGerais

        ''' <summary>True when the school of this NIF has the invoicing menu active.</summary>
        Public Function NifTemAcessoMenuFaturacao(nif As String) As Boolean
            Dim dt = SQL.Q(BdItem.Inovar, "SELECT ativo FROM faturacao_acesso WHERE nif = @nif", SQL.Parameter("nif", If(nif, "")))
            Return dt.Rows.Count > 0 AndAlso Not IsDBNull(dt.Rows(0)(0)) AndAlso CBool(dt.Rows(0)(0))
        End Function

    End Class

End Namespace
