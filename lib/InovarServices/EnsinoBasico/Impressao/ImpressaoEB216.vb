Namespace InovarServices.EnsinoBasico.Impressao

    Partial Public Class EB216

        ''' <summary>
        ''' The attendance sheet of an AEC teacher in a subject and month (municipal model): one row per lesson of the
        ''' teacher's timetable in the subject that month that has a summary or an absence (Data, Hora, Turma, Sumario,
        ''' Presenca), with the teacher, subject, month, school year and the school's management body as parameters.
        ''' </summary>
        Public Function Imprime(idProfessor As Integer, mes As Integer, mesDesignacao As String, pkDisciplina As Integer, nomeDisciplina As String,
                                anoCivilDoMes As Integer, anoLetivo As Integer, orgaoGestao As String, nomeOrgaoGestao As String) As Telerik.Reporting.Report
            ' The first day of the month uses anoCivilDoMes, not anoLetivo. A month outside 1 to
            ' 12 makes the Date constructor throw.
            Dim inicio = New Date(anoCivilDoMes, mes, 1)
            ' x gathers each timetable slot and day that has a summary, or an absence tied to a
            ' slot, from the first of the month up to but not including the first of the next
            ' month. UNION keeps a single pair when both a summary and an absence exist. Only
            ' slots of this teacher and subject are kept. An absence matches a row when it is tied
            ' to the row's slot, or when it has no slot and has either no start time or the slot's
            ' start time. No matching absence gives Presente, a justified one gives Falta
            ' justificada, and anything else gives Falta. Several summaries of the same slot and
            ' day are joined with " / ".
            Dim dt = Db.Q("SELECT to_char(x.data, 'DD-MM-YYYY') AS ""Data"", coalesce(h.horainicio, '') || ' - ' || coalesce(h.horatermo, '') AS ""Hora"", " &
                          "trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                          "coalesce((SELECT string_agg(s.texto, ' / ') FROM sumario s WHERE s.fk_horario = h.pk_horario AND s.data::date = x.data), '') AS ""Sumario"", " &
                          "CASE WHEN NOT EXISTS (SELECT 1 FROM faltaprofessor f WHERE f.fk_professor = @p AND f.data::date = x.data AND (f.fk_horario = h.pk_horario OR (f.fk_horario IS NULL AND (f.horainicio IS NULL OR f.horainicio = h.horainicio)))) THEN 'Presente' " &
                          "WHEN EXISTS (SELECT 1 FROM faltaprofessor f WHERE f.fk_professor = @p AND f.data::date = x.data AND coalesce(f.justificada, false) AND (f.fk_horario = h.pk_horario OR (f.fk_horario IS NULL AND (f.horainicio IS NULL OR f.horainicio = h.horainicio)))) THEN 'Falta justificada' " &
                          "ELSE 'Falta' END AS ""Presenca"" " &
                          "FROM (SELECT fk_horario, data::date AS data FROM sumario WHERE data >= @i AND data < @f UNION SELECT fk_horario, data::date FROM faltaprofessor WHERE data >= @i AND data < @f AND fk_horario IS NOT NULL) x " &
                          "JOIN horario h ON h.pk_horario = x.fk_horario LEFT JOIN turma t ON t.pk_turma = h.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano " &
                          "WHERE h.fk_professor = @p AND h.fk_disciplina = @d ORDER BY x.data, h.horainicio",
                          "p", idProfessor, "d", pkDisciplina, "i", inicio, "f", inicio.AddMonths(1))
            Dim rpt As New Telerik.Reporting.Report With {.Name = "EB216", .DocumentName = "Ficha de assiduidade", .DataSource = dt}
            ' The name is empty when the teacher is not found.
            rpt.ReportParameters("Docente").Value = If(Db.S("SELECT nome FROM professor WHERE pk_professor = @p", "p", idProfessor), "").ToString()
            rpt.ReportParameters("Disciplina").Value = nomeDisciplina
            ' The month label is the given month name, then " de ", then the calendar year.
            rpt.ReportParameters("Mes").Value = mesDesignacao & " de " & anoCivilDoMes
            rpt.ReportParameters("AnoLetivo").Value = anoLetivo & "/" & (anoLetivo + 1)
            rpt.ReportParameters("OrgaoGestao").Value = orgaoGestao
            rpt.ReportParameters("NomeOrgaoGestao").Value = nomeOrgaoGestao
            Return rpt
        End Function

    End Class

End Namespace
