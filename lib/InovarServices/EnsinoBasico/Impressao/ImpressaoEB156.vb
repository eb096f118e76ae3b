Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The information sheet of an enrolment in a term (EB156): grades per subject and module, syntheses and the class council's appreciation.</summary>
    Partial Public Class EB156

        ''' <summary>The support measures decided by the class council for the pupil in the term (equipapedagogicasintese).</summary>
        Public Property MedidasDeApoio As String = ""
        ''' <summary>The class council's global appreciation of the pupil in the term.</summary>
        Public Property ApreciacaoGlobal As String = ""
        ''' <summary>The enrolment's observations.</summary>
        Public Property Observacoes As String = ""

        ''' <summary>
        ''' One row per subject of the pupil's class (and per vocational module of the subject for the
        ''' class's year): Disciplina, Modulo, Nota (the term's grade, or the module's), Faltas (the
        ''' subject's absences), SinteseDescritiva (the teacher's appreciation of the term).
        ''' apenasModulosComNotas drops the modules with no grade; comAvaliacoesOutroAno adds the
        ''' modules of other years of the course graded for the pupil. Also reads the council's
        ''' measures and appreciation and the enrolment's observations.
        ''' </summary>
        Public Function Listar(pkMatricula As Integer, periodo As Integer, apenasModulosComNotas As Boolean, comAvaliacoesOutroAno As Boolean) As DataTable
            Dim s = Db.Q("SELECT coalesce(medidasapoio, '') AS medidas, coalesce(apreciacaoglobal, '') AS apreciacao FROM equipapedagogicasintese WHERE fk_matricula = @m AND periodo = @p " &
                         "ORDER BY pk_equipapedagogicasintese DESC LIMIT 1", "m", pkMatricula, "p", periodo)
            MedidasDeApoio = If(s.Rows.Count = 0, "", Db.Str(s.Rows(0), "medidas"))
            ApreciacaoGlobal = If(s.Rows.Count = 0, "", Db.Str(s.Rows(0), "apreciacao"))
            Observacoes = CStr(If(Db.S("SELECT observacoes FROM matricula WHERE pk_matricula = @m", "m", pkMatricula), ""))
            Return Db.Q("SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')) AS ""Modulo"", " &
                        "CASE WHEN mm.pk_modulomatrizcurricular IS NULL THEN coalesce((SELECT ad.nota FROM avaliacaodisciplina ad WHERE ad.fk_matricula = m.pk_matricula AND ad.fk_disciplina = d.pk_disciplina " &
                        "AND ad.periodo = @p AND NOT coalesce(ad.intercalar, false) ORDER BY ad.pk_avaliacaodisciplina DESC LIMIT 1), '') " &
                        "ELSE coalesce((SELECT av.nota FROM avaliacaomodulovocacional av WHERE av.fk_matricula = m.pk_matricula AND av.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular " &
                        "ORDER BY av.data DESC NULLS LAST, av.pk_avaliacaomodulovocacional DESC LIMIT 1), '') END AS ""Nota"", " &
                        "coalesce((SELECT sum(coalesce(f.tempos, 1)) FROM faltaaluno f WHERE f.fk_matricula = m.pk_matricula AND f.fk_disciplina = d.pk_disciplina), 0)::int AS ""Faltas"", " &
                        "coalesce((SELECT ap.texto FROM apreciacaodisciplina ap WHERE ap.fk_matricula = m.pk_matricula AND ap.fk_disciplina = d.pk_disciplina AND ap.periodo = @p " &
                        "AND NOT coalesce(ap.intercalar, false) ORDER BY ap.pk_apreciacaodisciplina DESC LIMIT 1), '') AS ""SinteseDescritiva"" " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "LEFT JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular AND (mm.ano IS NULL OR mm.ano = t.fk_ano OR (@o AND EXISTS " &
                        "(SELECT 1 FROM avaliacaomodulovocacional x WHERE x.fk_matricula = m.pk_matricula AND x.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular))) " &
                        "WHERE m.pk_matricula = @m AND coalesce(oc.mostranaimpressao, true) AND (NOT @n OR mm.pk_modulomatrizcurricular IS NULL OR EXISTS " &
                        "(SELECT 1 FROM avaliacaomodulovocacional x WHERE x.fk_matricula = m.pk_matricula AND x.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular AND coalesce(x.nota, '') <> '')) " &
                        "ORDER BY mc.ordem, d.nomeextenso, mm.numero", "m", pkMatricula, "p", periodo, "n", apenasModulosComNotas, "o", comAvaliacoesOutroAno)
        End Function

    End Class

End Namespace
