Imports FormulaEB219 = Relatorios.Alunos.BaseEB219_P117.Formula

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' A pupil's corrective measures (medidacorretiva) and the justified and unjustified absences
        ''' still to recover (faltaaluno not recuperada) (EB219): of the enrolment given, or with
        ''' todosAnosCurso of all the pupil's enrolments in the same course; only the subject of the
        ''' curricular matrix line given when there is one; with entreDatas only between the dates
        ''' given. The measures by date (ordenarPorDataMedida) or by subject then date; the absence
        ''' lists are left empty when not asked for (mostraFJ, mostraFI).
        ''' </summary>
        Public Function Imprimir_EB219(idAluno As Integer, idMatrizCurricular As Integer, idMatricula As Integer, idTurma As Integer, mostraFJ As Boolean, mostraFI As Boolean,
                                       ordenarPorDataMedida As Boolean, todosAnosCurso As Boolean, entreDatas As Boolean, dataInicio As Date, dataFim As Date) _
                                       As Tuple(Of List(Of FormulaEB219.MedidaCorretiva), List(Of FormulaEB219.FaltaJustificadaPorRepor), List(Of FormulaEB219.FaltaInjustificadaPorRepor))
            Dim matriculas As New List(Of Integer)
            If todosAnosCurso Then
                ' Takes every enrolment of the pupil in a class of the same course as idTurma.
                ' coalesce to 0 makes classes with no course match each other, so a pupil outside
                ' any course gets all his course-less enrolments.
                matriculas.AddRange(Db.Q("SELECT m.pk_matricula FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                                         "WHERE m.fk_aluno = @a AND coalesce(t.fk_curso, 0) = coalesce((SELECT t2.fk_curso FROM turma t2 WHERE t2.pk_turma = @t), 0)", "a", idAluno, "t", idTurma) _
                                    .Rows.Cast(Of DataRow)().Select(Function(r) Db.I(r, "pk_matricula")))
            End If
            If idMatricula <> 0 AndAlso Not matriculas.Contains(idMatricula) Then matriculas.Add(idMatricula)
            Dim m = Db.Arr(matriculas)
            ' A curricular matrix line narrows every query to its subject. 0 leaves @d at 0, which
            ' the "@d = 0 OR" tests read as every subject.
            Dim disc = If(idMatrizCurricular = 0, 0, Db.Int("SELECT fk_disciplina FROM matrizcurricular WHERE pk_matrizcurricular = @mc", "mc", idMatrizCurricular))
            ' Without entreDatas the range runs from Date.MinValue to Date.MaxValue, so the
            ' BETWEEN tests below let every date through.
            Dim ini = If(entreDatas, dataInicio.Date, Date.MinValue.Date)
            Dim fim = If(entreDatas, dataFim.Date, Date.MaxValue.Date)

            ' A measure with no datamedida passes the date test in any case, so undated measures
            ' appear even when a range is asked for.
            Dim medidas = Db.Q("SELECT coalesce(d.nomeextenso, '') AS disciplina, mc.datamedida, coalesce(mc.medida, '') AS medida, coalesce(mc.descricao, '') AS descricao " &
                               "FROM medidacorretiva mc LEFT JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                               "WHERE mc.fk_matricula = ANY(@m) AND (@d = 0 OR mc.fk_disciplina = @d) AND (mc.datamedida IS NULL OR mc.datamedida::date BETWEEN @i AND @f)",
                               "m", m, "d", disc, "i", ini, "f", fim).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New FormulaEB219.MedidaCorretiva With {.Disciplina = Db.Str(r, "disciplina"), .Data = If(IsDBNull(r("datamedida")), Date.MinValue, CDate(r("datamedida"))),
                                                                         .Medida = Db.Str(r, "medida"), .Descricao = Db.Str(r, "descricao")})
            ' Sorting happens here, not in SQL. Undated measures carry Date.MinValue, so they come
            ' first when sorting by date and last within their subject otherwise.
            medidas = If(ordenarPorDataMedida, medidas.OrderBy(Function(x) x.Data).ThenBy(Function(x) x.Disciplina), medidas.OrderBy(Function(x) x.Disciplina).ThenBy(Function(x) x.Data))

            ' One query shape serves both kinds. It groups by subject name and date and sums the
            ' lesson times, a missing count being 1. A null justificada counts as unjustified, and
            ' recovered absences are left out.
            Dim faltas = Function(justificadas As Boolean) Db.Q("SELECT coalesce(d.nomeextenso, '') AS disciplina, f.data, sum(coalesce(f.tempos, 1))::int AS tempos " &
                                                                "FROM faltaaluno f LEFT JOIN disciplina d ON d.pk_disciplina = f.fk_disciplina " &
                                                                "WHERE f.fk_matricula = ANY(@m) AND coalesce(f.justificada, false) = @j AND NOT coalesce(f.recuperada, false) " &
                                                                "AND (@d = 0 OR f.fk_disciplina = @d) AND f.data BETWEEN @i AND @f GROUP BY 1, 2 ORDER BY 2, 1",
                                                                "m", m, "j", justificadas, "d", disc, "i", ini, "f", fim).Rows.Cast(Of DataRow)()
            ' The absence query runs only for the kinds asked for. A list not asked for is
            ' returned empty rather than as Nothing.
            Dim fj = If(mostraFJ, faltas(True).Select(Function(r) New FormulaEB219.FaltaJustificadaPorRepor With {.Disciplina = Db.Str(r, "disciplina"), .Data = CDate(r("data")), .Tempos = Db.I(r, "tempos")}).ToList(),
                        New List(Of FormulaEB219.FaltaJustificadaPorRepor))
            Dim fi = If(mostraFI, faltas(False).Select(Function(r) New FormulaEB219.FaltaInjustificadaPorRepor With {.Disciplina = Db.Str(r, "disciplina"), .Data = CDate(r("data")), .Tempos = Db.I(r, "tempos")}).ToList(),
                        New List(Of FormulaEB219.FaltaInjustificadaPorRepor))
            ' The ordered measures are materialised here, so the caller gets three concrete lists.
            Return Tuple.Create(medidas.ToList(), fj, fi)
        End Function

    End Class

End Namespace
