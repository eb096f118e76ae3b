' The consents that guardians (encarregados de educação) gave.
Imports InovarDal.Model

Namespace InovarDal.DataAcessFactorys

    ''' <summary>
    ''' Only shared members and a private constructor, so the class is never instantiated.
    ''' </summary>
    Public NotInheritable Class ConsentimentoFactory

        Private Sub New()
        End Sub

        ''' <summary>The guardian's consents of a kind.</summary>
        Public Shared Function GetByEE(idEncarregadoEducacao As Integer, tipo As Integer) As List(Of Consentimento)
            ' Both the guardian and the type must match. An unknown guardian, or a type with no
            ' rows, gives an empty list and no error.
            Dim dt = DalSql.Q(DalSql.Ident, "SELECT pk_consentimento, fk_encarregadoeducacao, tipo, codigoconsentimento FROM consentimento " &
                              "WHERE fk_encarregadoeducacao = @ee AND tipo = @tipo ORDER BY pk_consentimento", "ee", idEncarregadoEducacao, "tipo", tipo)
            ' DalSql.V turns a NULL column into the type's default, so a missing code gives
            ' Nothing and a NULL key gives 0.
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New Consentimento With {
                .Id = DalSql.V(Of Integer)(r, "pk_consentimento"),
                .IdEncarregadoEducacao = DalSql.V(Of Integer)(r, "fk_encarregadoeducacao"),
                .Tipo = DalSql.V(Of Integer)(r, "tipo"),
                .CodigoConsentimento = DalSql.V(Of String)(r, "codigoconsentimento")}).ToList()
        End Function

    End Class

End Namespace
