Imports MembershipRolesProfiles.RGPD

Namespace InovarServices

    Partial Public NotInheritable Class RGPD_Helper

        ''' <summary>
        ''' The guardians of the professional students, by the keys given (table encarregadoeducacao of
        ''' the professional courses' database): one data subject each, with name, e-mail, phone and address.
        ''' </summary>
        Public Shared Function GetEntidadesEncEduProfissional(idsEncEdu As List(Of Integer)) As List(Of RGPD_LOG_Entidade)
            Return InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT pk_encarregadoeducacao, coalesce(nome, '') AS nome, coalesce(email, '') AS email, coalesce(telefone, '') AS telefone, " &
                                                      "trim(coalesce(morada, '') || ' ' || coalesce(codigopostal, '') || ' ' || coalesce(localidade, '')) AS morada " &
                                                      "FROM encarregadoeducacao WHERE pk_encarregadoeducacao = ANY(@ids) ORDER BY nome",
                                                      "ids", InovarProfissionalDAL.DAL.DbProfissional.PArr(idsEncEdu)).Rows.Cast(Of DataRow)().Select(
                Function(r) New RGPD_LOG_Entidade(CStr(r("nome")), "", "", CStr(r("email")), CStr(r("telefone")), CStr(r("morada")),
                                                  CInt(r("pk_encarregadoeducacao")), "", "", RGPD_TipoEntidade.EncarregadoEducacao)).ToList()
        End Function

    End Class

End Namespace
