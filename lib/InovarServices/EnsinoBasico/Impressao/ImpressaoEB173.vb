Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The appreciation of the work of a pupil in a term (EB173): per subject, the teacher's appreciation and the grade.</summary>
    Partial Public Class EB173

        ''' <summary>
        ''' The appreciation of a pupil's work in a term of a school year, final (avaliacaoFinal) or
        ''' interim: the pupil and class as parameters, one row per subject of his enrolment with the
        ''' teacher, the grade of the term and the appreciation written (apreciacaodisciplina).
        ''' </summary>
        Public Function Generate(periodo As Integer, pkAluno As Integer, anoLetivo As Integer, avaliacaoFinal As Boolean) As Telerik.Reporting.Report
            ' The report keeps its name and title from here. It is returned with the year and term
            ' parameters filled in even when the pupil has no enrolment in that school year.
            Dim rpt As New Telerik.Reporting.Report With {.Name = "EB173", .DocumentName = "Apreciação do trabalho desenvolvido pelo aluno"}
            ' Only the pupil's latest enrolment in the school year is used (highest pk_matricula,
            ' LIMIT 1). When there is none, m has no rows, and the pupil and class parameters stay
            ' unset.
            Dim m = Db.Q("SELECT m.pk_matricula, m.fk_turma, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, coalesce(a.numeroprocesso, 0) AS processo " &
                         "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                         "WHERE m.fk_aluno = @a AND t.anolectivo = @l ORDER BY m.pk_matricula DESC LIMIT 1", "a", pkAluno, "l", anoLetivo)
            ' The four columns are created before any query runs, so the report always receives
            ' the columns it binds to, even when it has no rows.
            Dim dt As New DataTable("Apreciacao")
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Professor", GetType(String))
            dt.Columns.Add("Classificacao", GetType(String))
            dt.Columns.Add("Apreciacao", GetType(String))
            rpt.ReportParameters("AnoLetivo").Value = anoLetivo & "/" & (anoLetivo + 1)
            ' For example, periodo 2 with avaliacaoFinal False gives "2.º Período (intercalar)".
            rpt.ReportParameters("Periodo").Value = periodo & ".º Período" & If(avaliacaoFinal, "", " (intercalar)")
            If m.Rows.Count > 0 Then
                Dim r0 = m.Rows(0)
                Dim pkM = Db.I(r0, "pk_matricula"), pkT = Db.I(r0, "fk_turma")
                rpt.ReportParameters("Aluno").Value = Db.Str(r0, "nome")
                rpt.ReportParameters("Numero").Value = Db.I(r0, "numero").ToString()
                rpt.ReportParameters("Processo").Value = Db.I(r0, "processo").ToString()
                rpt.ReportParameters("Turma").Value = (New TurmaService).DaNomeTurmaComAno(pkT, True)
                ' There is one row per subject offered to the class, ordered by curriculum order
                ' and then name. The teachers are all those linked to the class and subject,
                ' joined with ", ". The grade and the appreciation are the newest record for that
                ' term whose intercalar flag (null counts as false) equals NOT avaliacaoFinal. So
                ' a final print ignores interim records and an interim print ignores final ones. A
                ' missing record comes out as "".
                For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, '') AS disciplina, " &
                                              "coalesce((SELECT string_agg(p.nome, ', ' ORDER BY p.nome) FROM ligacaoprofessorturma l JOIN professor p ON p.pk_professor = l.fk_professor " &
                                              "WHERE l.fk_turma = oc.fk_turma AND l.fk_disciplina = d.pk_disciplina), '') AS professor, " &
                                              "coalesce((SELECT ad.nota FROM avaliacaodisciplina ad WHERE ad.fk_matricula = @m AND ad.fk_disciplina = d.pk_disciplina AND ad.periodo = @p " &
                                              "AND coalesce(ad.intercalar, false) = NOT @f ORDER BY ad.pk_avaliacaodisciplina DESC LIMIT 1), '') AS nota, " &
                                              "coalesce((SELECT ap.texto FROM apreciacaodisciplina ap WHERE ap.fk_matricula = @m AND ap.fk_disciplina = d.pk_disciplina AND ap.periodo = @p " &
                                              "AND coalesce(ap.intercalar, false) = NOT @f ORDER BY ap.pk_apreciacaodisciplina DESC LIMIT 1), '') AS apreciacao " &
                                              "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                              "WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "m", pkM, "t", pkT, "p", periodo, "f", avaliacaoFinal).Rows
                    dt.Rows.Add(Db.Str(r, "disciplina"), Db.Str(r, "professor"), Db.Str(r, "nota"), Db.Str(r, "apreciacao"))
                Next
            End If
            rpt.DataSource = dt
            Return rpt
        End Function

    End Class

End Namespace
