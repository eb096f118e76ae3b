Imports InovarMais.Core.Shared

Namespace InovarServices.GLOBAL_.Profissional

    Partial Public Class ProfisionalService

        ''' <summary>
        ''' The professional classes of a school in a school year (apenasComAlunos: only those with enrolments), as the
        ''' regular class lists hold them: named by year (its order "n.º Ano" when anoCurricular123) and course.
        ''' </summary>
        Public Shared Function DevolveTurmasProfissional(idEscola As Integer, anoLectivo As Integer, apenasComAlunos As Boolean, anoCurricular123 As Boolean) As List(Of DALDTOs.DTOTurmas)
            ' Classes with no school (fk_escola null) are listed for every school. The coalesce
            ' calls turn a missing year, order or course into 0 or '' before the row readers see
            ' them. When apenasComAlunos is false, NOT @c is true and every class passes. When it
            ' is true, only classes with at least one matricula row remain.
            Dim dt = InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT t.pk_turma, coalesce(t.designacao, '') AS designacao, coalesce(t.fk_ano, 0) AS fk_ano, coalesce(a.descricao, '') AS ano, " &
                                                       "coalesce(a.ordem, 0) AS ordem, coalesce(c.designacao, '') AS curso FROM turma t " &
                                                       "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                                                       "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) " &
                                                       "AND (NOT @c OR EXISTS (SELECT 1 FROM matricula m WHERE m.fk_turma = t.pk_turma)) ORDER BY a.ordem, t.designacao",
                                                       "a", anoLectivo, "e", idEscola, "c", apenasComAlunos)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r)
                                                         ' The year label for one row: with anoCurricular123
                                                         ' and ordem 2 it is "2.º Ano". An ordem of 0, which
                                                         ' a class with no year gets, falls back to the
                                                         ' description, and that is '' when there is no year.
                                                         Dim ano = If(anoCurricular123 AndAlso Db.I(r, "ordem") > 0, Db.I(r, "ordem") & ".º Ano", Db.Str(r, "ano"))
                                                         ' FK_EscolaAgrupamento is always idEscola, even for
                                                         ' a class with no school. The final name joins year
                                                         ' and course: "2.º Ano" and course "Multimédia" give
                                                         ' "2.º Ano (Multimédia)". An empty year gives "
                                                         ' (Multimédia)", which Trim turns into
                                                         ' "(Multimédia)".
                                                         Return New DALDTOs.DTOTurmas With {
                                                             .PK_Turma = Db.I(r, "pk_turma"), .NomeTurma = Db.Str(r, "designacao"), .FK_Ano = Db.I(r, "fk_ano"),
                                                             .AnoLectivo = anoLectivo, .FK_EscolaAgrupamento = idEscola, .AnoEscolar = ano,
                                                             .NomeAnoEscolarFinal = (ano & If(Db.Str(r, "curso") <> "", " (" & Db.Str(r, "curso") & ")", "")).Trim(),
                                                             .AppItem_ = AppItem.Profissional, .ModalidadeEnsino_ = ModalidadeDeEnsino.Profissional}
                                                     End Function).ToList()
        End Function

    End Class

End Namespace
