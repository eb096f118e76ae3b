Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The service distribution of teachers (EB210): one report per teacher.</summary>
    Partial Public Class EB210

        ''' <summary>
        ''' For each teacher given, a report with his classes and subjects of the school year
        ''' (ligacaoprofessorturma, classes of the school idEscola when not 0) and their weekly
        ''' lessons in his timetable (Turma, Disciplina, TemposSemanais, Modulos when mostraModulos:
        ''' the subject's vocational modules of the class's year); with incluirNaoLectivas also his
        ''' non-teaching activities. Professional classes are not in these tables (anoCurricular123
        ''' names their years). Nothing when no teacher is given.
        ''' </summary>
        Public Function Imprime(idsProfessores As List(Of Integer), anoLectivo As Integer, idEscola As Integer, anoCurricular123 As Boolean,
                                incluirNaoLectivas As Boolean, mostraModulos As Boolean) As Telerik.Reporting.ReportBook
            ' An empty or missing list gives Nothing instead of an empty book, so callers must
            ' check for Nothing before using the result.
            If idsProfessores Is Nothing OrElse idsProfessores.Count = 0 Then Return Nothing
            Dim book As New Telerik.Reporting.ReportBook With {.Name = "EB210", .DocumentName = "Distribuição de serviço"}
            ' All names are loaded in one query before the loop. An id with no professor row has
            ' no entry in the dictionary, so the report title and the Professor parameter fall
            ' back to an empty name through ContainsKey.
            Dim nomes = Db.Q("SELECT pk_professor, coalesce(nome, '') AS nome FROM professor WHERE pk_professor = ANY(@p)", "p", Db.Arr(idsProfessores)) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "pk_professor"), Function(r) Db.Str(r, "nome"))
            ' Distinct gives one report per teacher even when an id is repeated, in the order each
            ' id first appears.
            For Each pkP In idsProfessores.Distinct()
                ' Builds one row per link of the teacher to a class of the year, from any school
                ' when idEscola is 0, sorted by class label and then subject. The label is the
                ' abbreviated year name, or the year's designation when that is empty, followed by
                ' the class designation; trim drops the space when a part is missing.
                ' TemposSemanais counts the teacher's timetable slots for that class and subject.
                ' Modulos is built only when mostraModulos: it joins, with "; " in module-number
                ' order, the subject's modules in the class's curricular offer that have no year
                ' or the class's year, each shown by its code or else its number.
                Dim dt = Db.Q("SELECT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                              "(SELECT count(*) FROM horario h WHERE h.fk_professor = l.fk_professor AND h.fk_turma = l.fk_turma AND h.fk_disciplina = l.fk_disciplina)::int AS ""TemposSemanais"", " &
                              "CASE WHEN @m THEN coalesce((SELECT string_agg(trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')), '; ' ORDER BY mm.numero) " &
                              "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular " &
                              "WHERE oc.fk_turma = l.fk_turma AND mc.fk_disciplina = l.fk_disciplina AND (mm.ano IS NULL OR mm.ano = t.fk_ano)), '') ELSE '' END AS ""Modulos"" " &
                              "FROM ligacaoprofessorturma l JOIN turma t ON t.pk_turma = l.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                              "LEFT JOIN disciplina d ON d.pk_disciplina = l.fk_disciplina WHERE l.fk_professor = @p AND t.anolectivo = @a AND (@e = 0 OR t.fk_escola = @e) " &
                              "ORDER BY 1, 2", "p", pkP, "a", anoLectivo, "e", idEscola, "m", mostraModulos)
                If incluirNaoLectivas Then
                    ' Takes the activities assigned to the teacher for the year together with any
                    ' activity found in his timetable rows; UNION removes duplicates. tempos
                    ' counts his timetable slots for each activity.
                    For Each r As DataRow In Db.Q("SELECT DISTINCT an.descricao, (SELECT count(*) FROM horario h WHERE h.fk_professor = @p AND h.fk_actividadenaolectiva = an.pk_actividadenaolectiva)::int AS tempos " &
                                                  "FROM actividadenaolectiva an WHERE an.pk_actividadenaolectiva IN (SELECT fk_actividadenaolectiva FROM professoractividadenaolectiva WHERE fk_professor = @p AND anolectivo = @a " &
                                                  "UNION SELECT fk_actividadenaolectiva FROM horario WHERE fk_professor = @p) ORDER BY 1", "p", pkP, "a", anoLectivo).Rows
                        ' The four values fill Turma, Disciplina, TemposSemanais and Modulos by
                        ' position, so they must follow the column order of the class query.
                        ' Activities come after all class rows, with Turma and Modulos left empty.
                        dt.Rows.Add("", Db.Str(r, "descricao"), Db.I(r, "tempos"), "")
                    Next
                End If
                ' A teacher with no classes and no activities still gets a report, with an empty
                ' table.
                Dim rpt As New Telerik.Reporting.Report With {.Name = "EB210", .DocumentName = "Distribuição de serviço - " & If(nomes.ContainsKey(pkP), nomes(pkP), ""), .DataSource = dt}
                rpt.ReportParameters("Professor").Value = If(nomes.ContainsKey(pkP), nomes(pkP), "")
                ' Shows the school year as the start year and the next one, in the form N/N+1.
                rpt.ReportParameters("AnoLetivo").Value = anoLectivo & "/" & (anoLectivo + 1)
                book.Reports.Add(rpt)
            Next
            Return book
        End Function

        ''' <summary>
        ''' For each teacher given, a report with the lessons he gave between two dates (summaries of
        ''' his timetable's lessons) per class and subject: Turma, Disciplina, AulasDadas, Horas; with
        ''' incluirNaoLectivas also the non-teaching activities summarised (sumarioactividadenaolectiva).
        ''' Nothing when no teacher is given.
        ''' </summary>
        Public Function Imprime_HorasLecionadas(idsProfessores As List(Of Integer), anoLectivo As Integer, idEscola As Integer, anoCurricular123 As Boolean,
                                                incluirNaoLectivas As Boolean, mostraModulos As Boolean, dataInicio As Date, dataFim As Date) As Telerik.Reporting.ReportBook
            If idsProfessores Is Nothing OrElse idsProfessores.Count = 0 Then Return Nothing
            Dim book As New Telerik.Reporting.ReportBook With {.Name = "EB210c", .DocumentName = "Horas lecionadas"}
            For Each pkP In idsProfessores.Distinct()
                ' Counts each summary of a timetable slot as one lesson given. The teacher is the
                ' summary's own teacher or, when it has none, the slot's teacher. Both dates are
                ' compared as whole days and both are included. A lesson lasts horatermo minus
                ' horainicio in minutes, or 50 when either time is null or empty. The sum is
                ' turned into hours, rounded to two places. Example: lessons of 50 and 90 minutes
                ' plus one with no end time give 50 + 90 + 50 = 190 minutes, which is 3.17 hours.
                Dim dt = Db.Q("SELECT trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                              "count(*)::int AS ""AulasDadas"", round(sum(coalesce(extract(epoch FROM (nullif(h.horatermo, '')::time - nullif(h.horainicio, '')::time)) / 60, 50))::numeric / 60, 2)::float8 AS ""Horas"" " &
                              "FROM sumario s JOIN horario h ON h.pk_horario = s.fk_horario JOIN turma t ON t.pk_turma = h.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                              "LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina WHERE coalesce(s.fk_professor, h.fk_professor) = @p AND s.data::date BETWEEN @i AND @f " &
                              "AND t.anolectivo = @a AND (@e = 0 OR t.fk_escola = @e) GROUP BY 1, 2 ORDER BY 1, 2", "p", pkP, "i", dataInicio.Date, "f", dataFim.Date, "a", anoLectivo, "e", idEscola)
                If incluirNaoLectivas Then
                    ' Uses the same duration rule for summaries of non-teaching activities,
                    ' grouped by activity description; the description is empty when the activity
                    ' row is missing. No school-year or school filter applies here, unlike the
                    ' lesson query.
                    For Each r As DataRow In Db.Q("SELECT coalesce(an.descricao, '') AS descricao, count(*)::int AS n, round(sum(coalesce(extract(epoch FROM (nullif(s.horatermo, '')::time - nullif(s.horainicio, '')::time)) / 60, 50))::numeric / 60, 2)::float8 AS horas " &
                                                  "FROM sumarioactividadenaolectiva s LEFT JOIN actividadenaolectiva an ON an.pk_actividadenaolectiva = s.fk_actividadenaolectiva " &
                                                  "WHERE s.fk_professor = @p AND s.data::date BETWEEN @i AND @f GROUP BY 1 ORDER BY 1", "p", pkP, "i", dataInicio.Date, "f", dataFim.Date).Rows
                        ' Fills the row by position, like the class rows: Turma empty, the
                        ' description under Disciplina, the count under AulasDadas and the hours
                        ' under Horas.
                        dt.Rows.Add("", Db.Str(r, "descricao"), Db.I(r, "n"), CDbl(r("horas")))
                    Next
                End If
                ' The name is read once per teacher; when Db.S gives Nothing, the name becomes
                ' empty.
                Dim nome = CStr(If(Db.S("SELECT nome FROM professor WHERE pk_professor = @p", "p", pkP), ""))
                Dim rpt As New Telerik.Reporting.Report With {.Name = "EB210c", .DocumentName = "Horas lecionadas - " & nome, .DataSource = dt}
                rpt.ReportParameters("Professor").Value = nome
                ' The period is shown as its first and last days in dd-MM-yyyy, joined by " a ".
                rpt.ReportParameters("Periodo").Value = dataInicio.ToString("dd-MM-yyyy") & " a " & dataFim.ToString("dd-MM-yyyy")
                book.Reports.Add(rpt)
            Next
            Return book
        End Function

    End Class

End Namespace
