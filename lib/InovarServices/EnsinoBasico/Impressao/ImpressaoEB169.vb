Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The certificate of attendance of a vocational course (EB169): the modules of the enrolment's subjects.</summary>
    Partial Public Class EB169

        ''' <summary>
        ''' The modules of the subjects of the enrolment's class for the class's year: Disciplina,
        ''' Modulo, Horas (its hours in the course), Nota (the pupil's grade, only when comNotas and
        ''' only the modules concluded; else ""). legenda receives the text explaining the grades
        ''' when they are printed.
        ''' </summary>
        Public Function Listar(pkMatricula As Integer, comNotas As Boolean, ByRef legenda As String) As DataTable
            legenda = If(comNotas, "Classificação dos módulos concluídos, na escala de 0 a 20 valores.", "")
            Return Db.Q("SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')) AS ""Modulo"", " &
                        "coalesce((SELECT sum(dm.cargahoraria) FROM distribuicaomodulomatriz dm WHERE dm.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular), 0)::float8 AS ""Horas"", " &
                        "CASE WHEN @n THEN coalesce((SELECT av.nota FROM avaliacaomodulovocacional av WHERE av.fk_matricula = m.pk_matricula AND av.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular " &
                        "AND av.nota ~ '^[0-9]+([.,][0-9]+)?$' AND replace(av.nota, ',', '.')::numeric >= 10 ORDER BY av.data DESC NULLS LAST LIMIT 1), '') ELSE '' END AS ""Nota"" " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular AND (mm.ano IS NULL OR mm.ano = t.fk_ano) " &
                        "WHERE m.pk_matricula = @m ORDER BY mc.ordem, d.nomeextenso, mm.numero", "m", pkMatricula, "n", comNotas)
        End Function

    End Class

End Namespace
