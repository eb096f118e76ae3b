Imports InovarMais.Core.Shared

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesComportamentosAluno

        Partial Public Class ComportamentoAluno
            ''' <summary>
            ''' The short year name of the class (or its designacao); it is empty for professional
            ''' classes.
            ''' </summary>
            Public Property TurmaAno As String = ""
            Public Property Turma As String = ""
            ''' <summary>
            ''' It is filled only after every record is read, by the grouping pass at the end.
            ''' </summary>
            Public Property LegendaGraus As String = ""
        End Class

        ''' <summary>
        ''' The behaviour records (comportamento, or profissional.comportamento) of the students of
        ''' the classes between two dates, by class, date and student number; only of the grades
        ''' given when comGraus and the list is not empty. Each record carries its class (year and
        ''' letter) and the legend of the grades used in its class.
        ''' </summary>
        Public Function ImprimirComportamentoAluno_EB113(turmas As List(Of Integer), dataInicio As Date, dataTermo As Date, anoLetivo As Integer,
                                                         comGraus As Boolean, graus As List(Of Integer), app As AppItem) As ImpressoesComportamentosAlunoObject
            ' This prefix switches comportamento and matricula to the profissional schema.
            ' identaluno, professor and the names of ordinary classes come from the default schema
            ' in both cases.
            Dim e = If(app = AppItem.Profissional, "profissional.", "")
            ' A Nothing grade list counts as empty. With comGraus and an empty list, the SQL
            ' cardinality test keeps every grade.
            Dim lg = If(graus, New List(Of Integer)).ToArray()
            Dim res As New ImpressoesComportamentosAlunoObject
            ' Only the date part of c.data is compared, so both end days are included whole. The
            ' record's own class wins over the enrolment's class.
            For Each r As DataRow In Db.Q("SELECT coalesce(c.fk_turma, m.fk_turma) AS fk_turma, coalesce(i.nome, '') AS aluno, coalesce(i.numeroprocesso, 0) AS processo, c.data, " &
                                          "coalesce(p.nome, '') AS docente, coalesce(c.descricao, '') AS texto, coalesce(c.grau, 0) AS grau FROM " & e & "comportamento c " &
                                          "JOIN " & e & "matricula m ON m.pk_matricula = c.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                          "LEFT JOIN professor p ON p.pk_professor = c.fk_professor " &
                                          "WHERE coalesce(c.fk_turma, m.fk_turma) = ANY(@t) AND c.data::date >= @i AND c.data::date <= @f AND (NOT @g OR cardinality(@lg) = 0 OR c.grau = ANY(@lg)) " &
                                          "ORDER BY 1, c.data, m.numeroordemturma",
                                          "t", Db.Arr(If(turmas, New List(Of Integer))), "i", dataInicio.Date, "f", dataTermo.Date, "g", comGraus, "lg", lg).Rows
                Dim t = Db.I(r, "fk_turma")
                ' The class names are queried once per record, so a class is read again for each
                ' of its records. A class row that is not found leaves the names empty.
                Dim nomes = If(e = "", Db.Q("SELECT coalesce(t.designacao, '') AS turma, coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') AS ano FROM turma t " &
                                            "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", t),
                                   Db.Q("SELECT coalesce(designacao, '') AS turma, '' AS ano FROM profissional.turma WHERE pk_turma = @t", "t", t))
                ' A record with no grade gets 0, and a null date gives an empty Data.
                res.Comportamentos.Add(New ComportamentoAluno With {.Aluno = Db.Str(r, "aluno"), .NumProcesso = CStr(Db.I(r, "processo")),
                    .Data = If(Db.DN(r, "data").HasValue, Db.D(r, "data").ToString("dd-MM-yyyy"), ""),
                    .Docente = Db.Str(r, "docente"), .TextoComportamento = Db.Str(r, "texto"), .Grau = Db.I(r, "grau"),
                    .Turma = If(nomes.Rows.Count = 0, "", Db.Str(nomes.Rows(0), "turma")), .TurmaAno = If(nomes.Rows.Count = 0, "", Db.Str(nomes.Rows(0), "ano"))})
            Next
            ' Records are grouped by the printed class name, so classes with the same year and
            ' letter share one legend.
            For Each grupo In res.Comportamentos.GroupBy(Function(c) c.TurmaAno & " " & c.Turma)
                ' Zero grades are dropped, and the rest are deduplicated and sorted: grades 3, 0,
                ' 1, 3 give "Grau 1; Grau 3".
                Dim legenda = String.Join("; ", grupo.Select(Function(c) c.Grau).Where(Function(g) g <> 0).Distinct().OrderBy(Function(g) g).Select(Function(g) "Grau " & g))
                For Each c In grupo
                    c.LegendaGraus = legenda
                Next
            Next
            ' The overall legend follows the same rule across all the classes together.
            res.LegendaGraus = String.Join("; ", res.Comportamentos.Select(Function(c) c.Grau).Where(Function(g) g <> 0).Distinct().OrderBy(Function(g) g).Select(Function(g) "Grau " & g))
            Return res
        End Function

    End Class

End Namespace
