Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The individual record (terms) of a pupil of a vocational course (EB159): his grades per subject and module.</summary>
    Partial Public Class EB159

        Private Const Legenda As String = "Classificações na escala de 0 a 20 valores."

        Private Shared Function Modulos(filtro As String, ParamArray nv() As Object) As DataTable
            Return Db.Q("SELECT DISTINCT ON (mm.pk_modulomatrizcurricular, m.pk_matricula) coalesce(t.anolectivo, 0) || '/' || (coalesce(t.anolectivo, 0) + 1) AS ""AnoLetivo"", " &
                        "coalesce(d.nomeextenso, '') AS ""Disciplina"", trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')) AS ""Modulo"", " &
                        "coalesce(av.nota, '') AS ""Nota"", coalesce(to_char(av.data, 'DD-MM-YYYY'), '') AS ""Data"", mc.ordem, mm.numero " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular " &
                        "LEFT JOIN LATERAL (SELECT x.nota, x.data FROM avaliacaomodulovocacional x WHERE x.fk_matricula = m.pk_matricula AND x.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular " &
                        "ORDER BY x.data DESC NULLS LAST, x.pk_avaliacaomodulovocacional DESC LIMIT 1) av ON true WHERE " & filtro &
                        " ORDER BY mm.pk_modulomatrizcurricular, m.pk_matricula", nv)
        End Function

        Private Shared Function Ordena(dt As DataTable) As DataTable
            Dim v = dt.DefaultView
            v.Sort = "AnoLetivo, ordem, Disciplina, numero"
            Dim r = v.ToTable()
            r.Columns.Remove("ordem")
            r.Columns.Remove("numero")
            Return r
        End Function

        ''' <summary>Every module of the course's subjects in the pupil's enrolments in the course (up to the school year), with his grade: AnoLetivo, Disciplina, Modulo, Nota, Data.</summary>
        Public Function Listar_TodasDoCurso(pkAluno As Integer, anoLectivo As Integer, pkCurso As Integer, ByRef legendaTexto As String) As DataTable
            legendaTexto = Legenda
            Return Ordena(Modulos("m.fk_aluno = @a AND t.fk_curso = @c AND t.anolectivo <= @l AND (mm.ano IS NULL OR mm.ano = t.fk_ano)", "a", pkAluno, "c", pkCurso, "l", anoLectivo))
        End Function

        ''' <summary>The same over all the pupil's enrolments up to the school year, whatever their course.</summary>
        Public Function Listar_TodasMatriculas(pkAluno As Integer, anoLectivo As Integer, pkCurso As Integer, ByRef legendaTexto As String) As DataTable
            legendaTexto = Legenda
            Return Ordena(Modulos("m.fk_aluno = @a AND t.anolectivo <= @l AND (mm.ano IS NULL OR mm.ano = t.fk_ano)", "a", pkAluno, "l", anoLectivo))
        End Function

        ''' <summary>Only the modules the pupil was graded in between two dates (of the course, when pkCurso is not 0).</summary>
        Public Function Listar_EntreDatas(pkAluno As Integer, anoLectivo As Integer, dataInicio As Date, dataTermo As Date, pkCurso As Integer, ByRef legendaTexto As String) As DataTable
            legendaTexto = Legenda
            Return Ordena(Modulos("m.fk_aluno = @a AND (@c = 0 OR t.fk_curso = @c) AND av.data::date BETWEEN @i AND @f", "a", pkAluno, "c", pkCurso, "i", dataInicio.Date, "f", dataTermo.Date))
        End Function

    End Class

End Namespace
