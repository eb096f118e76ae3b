Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The evaluation sheet of a vocational module (UFCD) of a class (EB153).</summary>
    Partial Public Class EB153

        ''' <summary>
        ''' The pupils of the class who take the subject, with their evaluation of the module on the
        ''' date given (else their latest): Numero, Processo, Nome, Nota, Data. The pupils come by name
        ''' (ordenarAlfabeticamente), process number (numPautaTurmaProcesso) or class number.
        ''' qtdUFCD: how many modules a pupil may take; the pupil's count of graded modules of the
        ''' subject (ModulosAvaliados) goes in each row to compare with it (QtdUFCD).
        ''' </summary>
        Public Function Listar(pkDisciplina As Integer, pkTurma As Integer, pkGrupoOpcaoDisciplinar As Integer, pkModulo As Integer, numPautaTurmaProcesso As Boolean,
                               ordenarAlfabeticamente As Boolean, data As Date, qtdUFCD As Integer) As DataTable
            Dim ordem = If(ordenarAlfabeticamente, "a.nome", If(numPautaTurmaProcesso, "a.numeroprocesso, a.nome", "m.numeroordemturma, a.nome"))
            Return Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.numeroprocesso, 0) AS ""Processo"", coalesce(a.nome, '') AS ""Nome"", " &
                        "coalesce(av.nota, '') AS ""Nota"", coalesce(to_char(av.data, 'DD-MM-YYYY'), '') AS ""Data"", " &
                        "(SELECT count(DISTINCT x.fk_modulomatrizcurricular) FROM avaliacaomodulovocacional x JOIN modulomatrizcurricular mx ON mx.pk_modulomatrizcurricular = x.fk_modulomatrizcurricular " &
                        "JOIN matrizcurricular mcx ON mcx.pk_matrizcurricular = mx.fk_matrizcurricular WHERE x.fk_matricula = m.pk_matricula AND mcx.fk_disciplina = @d AND coalesce(x.nota, '') <> '')::int AS ""ModulosAvaliados"", " &
                        "@q AS ""QtdUFCD"" " &
                        "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                        "LEFT JOIN LATERAL (SELECT x.nota, x.data FROM avaliacaomodulovocacional x WHERE x.fk_matricula = m.pk_matricula AND x.fk_modulomatrizcurricular = @mo " &
                        "ORDER BY (x.data::date = @dt) DESC, x.data DESC NULLS LAST, x.pk_avaliacaomodulovocacional DESC LIMIT 1) av ON true " &
                        "WHERE m.fk_turma = @t AND coalesce(m.fk_situacaodamatricula, 1) IN (1, 4, 6, 8) AND (NOT EXISTS (SELECT 1 FROM linhamatricula l WHERE l.fk_matricula = m.pk_matricula) " &
                        "OR EXISTS (SELECT 1 FROM linhamatricula l JOIN ofertaturno ot ON ot.pk_ofertaturno = l.fk_ofertaturno JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular WHERE l.fk_matricula = m.pk_matricula AND mc.fk_disciplina = @d " &
                        "AND (@g = 0 OR mc.fk_grupoopcaodisciplinar = @g))) ORDER BY " & ordem,
                        "t", pkTurma, "d", pkDisciplina, "g", pkGrupoOpcaoDisciplinar, "mo", pkModulo, "dt", data.Date, "q", qtdUFCD)
        End Function

    End Class

End Namespace
