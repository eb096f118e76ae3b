Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The information sheet of a pupil in a term, interim or periodic (EB234).</summary>
    Partial Public Class EB234

        ''' <summary>
        ''' The sheet of an enrolment in a term: the pupil, class and term as parameters; one row per
        ''' subject of the class with the grade of the term (interim or final), the absences
        ''' (justified, unjustified) of the term's dates and the teacher's appreciation. With
        ''' impressaoContinua the subjects with no grade are kept; comObservacoes adds the
        ''' enrolment's observations.
        ''' </summary>
        Public Function CriaRelatorio(pkMatricula As Integer, pkTurma As Integer, periodo As Integer, intercalar As Boolean, nomeReduzido As String, anoLetivo As Integer,
                                      anoLetivoTexto As String, nomePeriodo As String, impressaoContinua As Boolean, comObservacoes As Boolean) As Global.Relatorios.Alunos.EB234
            ' The report's Name falls back to "EB234" when nomeReduzido is Nothing or empty. Its
            ' DocumentName is chosen by intercalar alone, so it does not depend on the period text
            ' that is passed in.
            Dim rpt As New Global.Relatorios.Alunos.EB234
            rpt.Name = If(String.IsNullOrEmpty(nomeReduzido), "EB234", nomeReduzido)
            rpt.DocumentName = If(intercalar, "Ficha de Informação Intermédia", "Ficha de Informação Periódica")
            ' Every column is wrapped in coalesce, so the parameters get "" or 0 instead of NULL.
            ' An enrolment that does not exist returns no rows, and the four pupil parameters are
            ' then left untouched.
            Dim al = Db.Q("SELECT coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo, coalesce(m.numeroordemturma, 0) AS numero, coalesce(m.observacoes, '') AS observacoes " &
                          "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.pk_matricula = @m", "m", pkMatricula)
            If al.Rows.Count > 0 Then
                rpt.ReportParameters("Aluno").Value = Db.Str(al.Rows(0), "nome")
                rpt.ReportParameters("Processo").Value = Db.I(al.Rows(0), "processo").ToString()
                rpt.ReportParameters("Numero").Value = Db.I(al.Rows(0), "numero").ToString()
                ' Observations are copied only when comObservacoes is set; otherwise the
                ' Observacoes parameter keeps its value from the report.
                If comObservacoes Then rpt.ReportParameters("Observacoes").Value = Db.Str(al.Rows(0), "observacoes")
            End If
            rpt.ReportParameters("Turma").Value = (New TurmaService).DaNomeTurmaComAno(pkTurma, True)
            rpt.ReportParameters("AnoLetivo").Value = anoLetivoTexto
            rpt.ReportParameters("Periodo").Value = nomePeriodo
            ' The defaults MinValue and MaxValue make the absence range cover every date. That
            ' happens when periodo is outside 1 to 3, when the year has no row, or when a bound is
            ' NULL, and then all of the enrolment's absences are summed.
            Dim ini = Date.MinValue, fim = Date.MaxValue
            If periodo >= 1 AndAlso periodo <= 3 Then
                ' periodo is concatenated into the column names only after the range check above,
                ' so 2 selects p2datainicio and p2datafim. If the same year appears in several
                ' rows, the one with the highest key is used.
                Dim p = Db.Q("SELECT p" & periodo & "datainicio AS ini, p" & periodo & "datafim AS fim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo DESC LIMIT 1", "a", anoLetivo)
                If p.Rows.Count > 0 Then
                    ' Each bound is set on its own, so a missing start with a known end still
                    ' counts everything up to that end.
                    If Db.DN(p.Rows(0), "ini").HasValue Then ini = Db.DN(p.Rows(0), "ini").Value
                    If Db.DN(p.Rows(0), "fim").HasValue Then fim = Db.DN(p.Rows(0), "fim").Value
                End If
            End If
            ' One row is produced for each subject offered to the class, unless mostranaimpressao
            ' is false. Rows are sorted by matrix order, then by name. Grade and appreciation take
            ' the latest record for the period, and a NULL intercalar counts as false. Absences
            ' add up tempos, with NULL counting as 1, so records of 2 and NULL give 3. A NULL
            ' justificada counts as unjustified.
            Dim dt = Db.Q("SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                          "coalesce((SELECT ad.nota FROM avaliacaodisciplina ad WHERE ad.fk_matricula = @m AND ad.fk_disciplina = d.pk_disciplina AND ad.periodo = @p " &
                          "AND coalesce(ad.intercalar, false) = @i ORDER BY ad.pk_avaliacaodisciplina DESC LIMIT 1), '') AS ""Classificacao"", " &
                          "coalesce((SELECT sum(coalesce(f.tempos, 1)) FROM faltaaluno f WHERE f.fk_matricula = @m AND f.fk_disciplina = d.pk_disciplina AND f.justificada AND f.data BETWEEN @di AND @df), 0)::int AS ""FaltasJustificadas"", " &
                          "coalesce((SELECT sum(coalesce(f.tempos, 1)) FROM faltaaluno f WHERE f.fk_matricula = @m AND f.fk_disciplina = d.pk_disciplina AND NOT coalesce(f.justificada, false) AND f.data BETWEEN @di AND @df), 0)::int AS ""FaltasInjustificadas"", " &
                          "coalesce((SELECT ap.texto FROM apreciacaodisciplina ap WHERE ap.fk_matricula = @m AND ap.fk_disciplina = d.pk_disciplina AND ap.periodo = @p " &
                          "AND coalesce(ap.intercalar, false) = @i ORDER BY ap.pk_apreciacaodisciplina DESC LIMIT 1), '') AS ""Apreciacao"" " &
                          "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "WHERE oc.fk_turma = @t AND coalesce(oc.mostranaimpressao, true) ORDER BY mc.ordem, d.nomeextenso",
                          "m", pkMatricula, "t", pkTurma, "p", periodo, "i", intercalar, "di", ini.Date, "df", fim.Date)
            ' Rows are dropped only when both grade and appreciation are empty, so absences alone
            ' never keep a subject. ToList snapshots the rows first, because removing rows while
            ' enumerating dt.Rows would fail.
            If Not impressaoContinua Then
                For Each r In dt.Rows.Cast(Of DataRow)().Where(Function(x) Db.Str(x, "Classificacao") = "" AndAlso Db.Str(x, "Apreciacao") = "").ToList()
                    dt.Rows.Remove(r)
                Next
            End If
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

End Namespace
