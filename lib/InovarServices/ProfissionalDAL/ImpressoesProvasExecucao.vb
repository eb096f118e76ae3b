Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The course execution map of the classes given (the class given when none): per class
        ''' and page of ten subjects, one row per student: Numero, Nome, NomeDisciplina1..10 (the
        ''' same in every row), Valor1..10 (periods attended between the dates: lessons given less
        ''' absences), NomeDisciplina_Total, Total. All the course's subjects, or the class's.
        ''' </summary>
        Public Function ImprimirMapa116(idEscola As Integer, dataInicio As Date, dataFim As Date, turmas As List(Of Integer), idTurma As Integer, porProcesso As Boolean, todasDisciplinasCurso As Boolean) As List(Of DataTable)
            Dim res As New List(Of DataTable)
            ' When a non-empty class list is given, idTurma is ignored. With a null or empty list,
            ' a one-element list holding idTurma is used instead, so a single loop serves both
            ' calls.
            Dim lista = If(turmas IsNot Nothing AndAlso turmas.Count > 0, turmas, New List(Of Integer) From {idTurma})
            For Each t In lista
                Dim classes As New List(Of Integer) From {t}
                ' Lessons and absences are pooled over the course's classes (keys of 0 or below
                ' dropped) plus t itself. Union removes duplicates, so t is counted once. Students
                ' are still taken from t alone, further down.
                If todasDisciplinasCurso Then classes = New TurmaService().DaLista3TurmasCurso(t, idEscola).Where(Function(x) x > 0).Union({t}).ToList()
                Dim aulas = AulasDadas(classes, 0, dataInicio, dataFim)
                Dim faltas = FaltasAlunos(classes, dataInicio, dataFim, False)
                ' Groups lesson rows by subject key into tuples of key, the name from the group's
                ' first row, and the summed "tempos". For example, rows of 2, 2 and 3 periods for
                ' one subject give Item3 = 7. Subjects keep the order in which they first appear
                ' in the lessons table.
                Dim disciplinas = aulas.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina")).Select(Function(g) Tuple.Create(g.Key, RS(g.First(), "nomeextenso"), g.Sum(Function(r) RI(r, "tempos")))).ToList()
                ' A class with no lessons in the date range produces no table, so the result can
                ' hold fewer tables than there are classes.
                If disciplinas.Count = 0 Then Continue For
                ' Integer division gives the last page index. With 23 subjects, (23 - 1) \ 10 = 2,
                ' so pages 0, 1 and 2 hold 10, 10 and 3 subjects.
                For p = 0 To (disciplinas.Count - 1) \ 10
                    Dim cols As New List(Of String) From {"Numero:Int32", "Nome"}
                    ' Every page gets all ten subject/value pairs of columns, whether or not the
                    ' page has ten subjects, so the layout is fixed.
                    For n = 1 To 10 : cols.Add("NomeDisciplina" & n) : cols.Add("Valor" & n & ":Double") : Next
                    cols.Add("NomeDisciplina_Total") : cols.Add("Total:Double")
                    Dim dt = NovaTabela("Mapa116", cols.ToArray())
                    ' Page p takes subjects p*10 through p*10+9. Only the last page can be shorter
                    ' than ten.
                    Dim pagina = disciplinas.Skip(p * 10).Take(10).ToList()
                    ' The students are listed again for each page, so every page of a class has
                    ' the same rows in the same order.
                    For Each a As DataRow In AlunosOrdenados(t, False, porProcesso).Rows
                        Dim idA = RI(a, "fk_aluno")
                        Dim row = dt.NewRow()
                        row("Numero") = NumeroDoAluno(a, porProcesso) : row("Nome") = RS(a, "nome")
                        Dim total As Double = 0
                        For n = 1 To 10
                            ' Slots beyond the page's subjects get an empty name and a value of 0,
                            ' so the fixed columns are still filled.
                            If n > pagina.Count Then
                                row("NomeDisciplina" & n) = "" : row("Valor" & n) = 0
                                Continue For
                            End If
                            Dim d = pagina(n - 1)
                            ' This student's absences in this subject are summed from "ft" by
                            ' scanning the whole absences table. That scan happens once per cell.
                            Dim f = faltas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA AndAlso RI(x, "pk_disciplina") = d.Item1).Sum(Function(x) RD(x, "ft"))
                            ' Attended periods are lessons given minus absences, floored at zero.
                            ' For example, 7 given and 9 absent gives 0 rather than -2.
                            Dim v = Math.Max(d.Item3 - f, 0)
                            row("NomeDisciplina" & n) = d.Item2 : row("Valor" & n) = v
                            ' Only this page's subjects add to the total. When a class spans
                            ' several pages, each table's Total is a subtotal for that page.
                            total += v
                        Next
                        row("NomeDisciplina_Total") = "Total" : row("Total") = total
                        dt.Rows.Add(row)
                    Next
                    ' Tables are appended class by class, and within a class page by page.
                    res.Add(dt)
                Next
            Next
            Return res
        End Function

        ''' <summary>
        ''' The attendance register of a class on a day by lesson period (up to twelve): NumOrdem,
        ''' NumProcesso, NumMatricula (0, for the totals), Nome, Presenca1..12 ("P" present, "F"
        ''' absent in a period with a summary, "" otherwise). The summaries ("dd-MM#lesson#module") are those of the day.
        ''' </summary>
        Public Function ImprimirMapa065b(idTurma As Integer, dataInicio As Date, dataFim As Date, sumarios As List(Of String), tempos As List(Of DTOTemposLectivos), alfabetica As Boolean) As DataTable
            ' Twelve presence columns always exist. Those beyond the periods given are left empty
            ' for every student.
            Dim cols As New List(Of String) From {"NumOrdem:Int32", "NumProcesso:Int32", "NumMatricula:Int32", "Nome"}
            For n = 1 To 12 : cols.Add("Presenca" & n) : Next
            Dim dt = NovaTabela("Mapa065b", cols.ToArray())
            ' Start hours are coalesced to an empty string, so the string comparisons that follow
            ' never meet a null.
            Dim aulas = PQ("SELECT pk_professorsumario, coalesce(horainicio, '') AS hi, fk_tempolectivo FROM professorsumario WHERE fk_turma = @t AND datasumario::date BETWEEN @i AND @f",
                           "t", idTurma, "i", dataInicio.Date, "f", dataFim.Date)
            ' DISTINCT keeps one row per student, summary and hour. Only the existence of an
            ' absence is tested below, so repeated absence records for a period change nothing.
            Dim faltas = PQ("SELECT DISTINCT m.fk_aluno, tf.fk_professorsumario, coalesce(tf.horainicio, '') AS hi FROM tempotipofalta tf JOIN linhamatriculafalta f ON f.pk_linhamatriculafalta = tf.fk_linhamatriculafalta " &
                            "JOIN linhamatricula lm ON lm.pk_linhamatricula = f.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                            "WHERE m.fk_turma = @t AND f.datafalta::date BETWEEN @i AND @f", "t", idTurma, "i", dataInicio.Date, "f", dataFim.Date)
            ' A null tempos list means no periods, so every presence cell becomes empty. Periods
            ' past the twelfth are dropped.
            Dim ts = If(tempos, New List(Of DTOTemposLectivos)).Take(12).ToList()
            ' the summary of each period: same period key, or the same start hour
            Dim sumarioTempo = ts.Select(Function(tp) aulas.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) (tp.PK_TempoLectivo > 0 AndAlso RI(r, "fk_tempolectivo") = tp.PK_TempoLectivo) OrElse
                                                                                                     (tp.HoraInicio <> "" AndAlso RS(r, "hi") = tp.HoraInicio))).ToList()
            ' The students come from this class only; alfabetica chooses the order.
            For Each a As DataRow In AlunosOrdenados(idTurma, alfabetica, False).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim row = dt.NewRow()
                ' NumMatricula is set to 0 on every row.
                row("NumOrdem") = RI(a, "numeroordemturma") : row("NumProcesso") = RI(a, "numeroprocesso") : row("NumMatricula") = 0 : row("Nome") = RS(a, "nome")
                For n = 1 To 12
                    ' sumarioTempo has one entry per period in ts, and that entry is Nothing when
                    ' no summary matched. Positions past its count are treated the same as a
                    ' period with no summary.
                    Dim s = If(n <= sumarioTempo.Count, sumarioTempo(n - 1), Nothing)
                    If s Is Nothing Then
                        row("Presenca" & n) = ""
                    Else
                        Dim pk = RI(s, "pk_professorsumario"), hi = ts(n - 1).HoraInicio
                        ' An absence counts when it has this student and summary and the hours
                        ' agree. An empty hour on either side matches any hour. For example, an
                        ' absence stored with hour "" marks "F" in every period tied to that
                        ' summary.
                        row("Presenca" & n) = If(faltas.Rows.Cast(Of DataRow)().Any(Function(x) RI(x, "fk_aluno") = idA AndAlso RI(x, "fk_professorsumario") = pk AndAlso (RS(x, "hi") = "" OrElse hi = "" OrElse RS(x, "hi") = hi)), "F", "P")
                    End If
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The make-up exam sheet of a subject on a day and hour of the season: one row per student
        ''' of each module with an exam then: Disciplina, Modulo, Processo, Nome, Turma, Data, Hora, Sala.
        ''' </summary>
        Public Function ImprimirMapa079a(idEpoca As Integer, idDisciplina As Integer, dia As Date, hora As String, anoCurricular123 As Boolean, ordemNatural As Boolean) As DataTable
            ' Processo is the only column declared as a number.
            Dim dt = NovaTabela("Mapa079a", "Disciplina", "Modulo", "Processo:Int32", "Nome", "Turma", "Data", "Hora", "Sala")
            Dim sp As New ProvasRecuperacaoService
            ' Exams are matched on the exact day and hour. A null hora becomes an empty string,
            ' which matches exams stored without an hour because the stored hour is coalesced the
            ' same way.
            For Each c As DataRow In PQ("SELECT c.fk_modulo, coalesce(d.nomeextenso, '') AS disciplina, coalesce(mo.codigo, '') AS codigo, coalesce(mo.designacao, '') AS designacao, coalesce(c.salaprova, '') AS sala " &
                                       "FROM calendarioepocarecuperacao c LEFT JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = c.fk_modulo " &
                                       "WHERE c.fk_epocarecuperacao = @e AND c.fk_disciplina = @d AND c.dataprova::date = @dia AND coalesce(c.horaprova, '') = @h ORDER BY " & If(ordemNatural, "mo.numero, mo.codigo", "mo.designacao"),
                                       "e", idEpoca, "d", idDisciplina, "dia", dia.Date, "h", If(hora, "")).Rows
                ' Trim strips leading and trailing spaces and hyphens. A missing code turns " -
                ' Name" into "Name", and a missing name leaves just the code.
                Dim modulo = If(ordemNatural, (RS(c, "codigo") & " - " & RS(c, "designacao")).Trim(" "c, "-"c), RS(c, "designacao"))
                ' Students are looked up per module for this one subject. A module that returns no
                ' students adds no rows.
                For Each a In sp.DaListaAlunosClassificacaoProvaRecuperacao(idEpoca, New List(Of Integer) From {idDisciplina}, RI(c, "fk_modulo"), anoCurricular123)
                    ' Day and hour are printed from the arguments. The WHERE clause ensures they
                    ' equal the stored values.
                    dt.Rows.Add(RS(c, "disciplina"), modulo, a.Processo, a.Nome, a.Turma, dia.ToString("dd-MM-yyyy"), If(hora, ""), RS(c, "sala"))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The exam calendar of a subject in the season: Disciplina, Modulo, Data, Hora, Sala, Docente,
        ''' Alunos (students with that exam; only modules with students when validarInscritos).
        ''' </summary>
        Public Function ImprimirMapa081(idEpoca As Integer, idDisciplina As Integer, anoCurricular123 As Boolean, validarInscritos As Boolean, ordemNatural As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa081", "Disciplina", "Modulo", "Data", "Hora", "Sala", "Docente", "Alunos:Int32")
            Dim sp As New ProvasRecuperacaoService
            ' Every exam of the subject in the season is listed, ordered by day, then hour, then
            ' module. The order of modules follows ordemNatural.
            For Each c As DataRow In PQ("SELECT c.fk_modulo, coalesce(d.nomeextenso, '') AS disciplina, coalesce(mo.codigo, '') AS codigo, coalesce(mo.designacao, '') AS designacao, c.dataprova, " &
                                       "coalesce(c.horaprova, '') AS hora, coalesce(c.salaprova, '') AS sala, coalesce(p.nome, '') AS docente FROM calendarioepocarecuperacao c " &
                                       "LEFT JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = c.fk_modulo LEFT JOIN professor p ON p.pk_professor = c.fk_professor " &
                                       "WHERE c.fk_epocarecuperacao = @e AND c.fk_disciplina = @d ORDER BY c.dataprova, c.horaprova, " & If(ordemNatural, "mo.numero, mo.codigo", "mo.designacao"),
                                       "e", idEpoca, "d", idDisciplina).Rows
                ' The student count costs one service call per exam row.
                Dim n = sp.DaListaAlunosClassificacaoProvaRecuperacao(idEpoca, New List(Of Integer) From {idDisciplina}, RI(c, "fk_modulo"), anoCurricular123).Count
                ' With validarInscritos, exams without students are skipped. Otherwise they are
                ' listed with 0.
                If validarInscritos AndAlso n = 0 Then Continue For
                ' dataprova is not coalesced in the query, so a null date prints as an empty
                ' string.
                Dim d = RDN(c, "dataprova")
                dt.Rows.Add(RS(c, "disciplina"), If(ordemNatural, (RS(c, "codigo") & " - " & RS(c, "designacao")).Trim(" "c, "-"c), RS(c, "designacao")),
                            If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), RS(c, "hora"), RS(c, "sala"), RS(c, "docente"), n)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The make-up exams of a student in the season: Disciplina, Modulo, Data, Hora, Sala (day and
        ''' hour only when asked), Nota, Turma.
        ''' </summary>
        Public Function ImprimirMapa082(idEpoca As Integer, idAluno As Integer, ordemNatural As Boolean, comDataHora As Boolean, anoCurricular123 As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa082", "Disciplina", "Modulo", "Data", "Hora", "Sala", "Nota", "Turma")
            Dim ts As New TurmaService
            ' The calendar is joined with a LEFT JOIN, so exams that have no scheduled slot still
            ' appear, with empty day, hour and room. A missing grade comes out as an empty string.
            For Each r As DataRow In PQ("SELECT coalesce(d.nomeextenso, '') AS disciplina, coalesce(mo.codigo, '') AS codigo, coalesce(mo.designacao, '') AS designacao, c.dataprova, coalesce(c.horaprova, '') AS hora, " &
                                       "coalesce(c.salaprova, '') AS sala, coalesce(p.nota, '') AS nota, m.fk_turma FROM provarecuperacao p JOIN linhamatriculamodulo lmm ON lmm.pk_linhamatriculamodulo = p.fk_linhamatriculamodulo " &
                                       "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                                       "JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                                       "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular JOIN disciplina d ON d.pk_disciplina = x.pk_disciplina " &
                                       "LEFT JOIN calendarioepocarecuperacao c ON c.fk_epocarecuperacao = p.fk_epocarecuperacao AND c.fk_disciplina = x.pk_disciplina AND c.fk_modulo = mo.pk_modulocurricular " &
                                       "WHERE p.fk_epocarecuperacao = @e AND m.fk_aluno = @a ORDER BY d.nomeextenso, " & If(ordemNatural, "mo.numero, mo.codigo", "mo.designacao"), "e", idEpoca, "a", idAluno).Rows
                Dim d = RDN(r, "dataprova")
                ' When comDataHora is False, day, hour and room are blanked even where a slot
                ' exists.
                dt.Rows.Add(RS(r, "disciplina"), If(ordemNatural, (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), RS(r, "designacao")),
                            If(comDataHora AndAlso d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), If(comDataHora, RS(r, "hora"), ""), If(comDataHora, RS(r, "sala"), ""), RS(r, "nota"),
                            ts.DaNomeDaTurma(RI(r, "fk_turma"), anoCurricular123))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The module grades of a subject of a class: one row per student (Numero, Nome) and
        ''' Modulo1..20 (codes, the same in every row), Nota1..20, then NotaFinal.
        ''' </summary>
        Public Function ImprimirMapa111(idTurma As Integer, idDisciplina As Integer, idComponente As Integer, porProcesso As Boolean, alfabetica As Boolean) As DataTable
            Dim cols As New List(Of String) From {"Numero:Int32", "Nome"}
            For n = 1 To 20 : cols.Add("Modulo" & n) : cols.Add("Nota" & n) : Next
            cols.Add("NotaFinal")
            Dim dt = NovaTabela("Mapa111", cols.ToArray())
            ' Grades for all subjects of the class are fetched once, then filtered in memory to
            ' the subject given.
            Dim notas = NotasModulos({idTurma}, 0, True).Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "pk_disciplina") = idDisciplina).ToList()
            ' Each module key is kept once, taken from its first grade row and in order of first
            ' appearance. Only the first twenty modules get columns.
            Dim modulos = notas.GroupBy(Function(r) RI(r, "pk_modulocurricular")).Select(Function(g) g.First()).Take(20).ToList()
            For Each a As DataRow In AlunosOrdenados(idTurma, alfabetica, porProcesso).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim row = dt.NewRow()
                row("Numero") = NumeroDoAluno(a, porProcesso) : row("Nome") = RS(a, "nome")
                For n = 1 To 20
                    If n > modulos.Count Then
                        row("Modulo" & n) = "" : row("Nota" & n) = ""
                        Continue For
                    End If
                    Dim idM = RI(modulos(n - 1), "pk_modulocurricular")
                    ' The module code is shown when it is not empty; otherwise the module number
                    ' is shown as text.
                    row("Modulo" & n) = If(RS(modulos(n - 1), "codigo") <> "", RS(modulos(n - 1), "codigo"), CStr(RI(modulos(n - 1), "numero")))
                    ' If a student has several rows for one module, the first is used. A module
                    ' with no row for the student leaves the grade empty.
                    Dim m = notas.FirstOrDefault(Function(r) RI(r, "fk_aluno") = idA AndAlso RI(r, "pk_modulocurricular") = idM)
                    row("Nota" & n) = If(m Is Nothing, "", RS(m, "nota"))
                Next
                ' The final grade uses all of the student's rows for the subject. That includes
                ' modules beyond the twentieth, which have no column of their own.
                row("NotaFinal") = NotaFinalDisciplina(notas.Where(Function(r) RI(r, "fk_aluno") = idA))
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

    End Class

    Partial Public Class ProfessorService

        ''' <summary>The classes the teacher directs in the school year: IDTurma, Turma.</summary>
        Public Function DaListaTurmasDirectorTurma(idProfessor As Integer, anoLectivo As Integer, anoCurricular123 As Boolean) As DataSet
            ' The classes are those whose director key is the teacher, filtered on the class's
            ' school year.
            Return TurmasDS(PInts("SELECT pk_turma FROM turma WHERE fk_professordirectorturma = @p AND anolectivo = @a", "p", idProfessor, "a", anoLectivo), anoCurricular123)
        End Function

        ''' <summary>The classes where the teacher has a subject in the school year (active assignments): IDTurma, Turma.</summary>
        Public Function DaListaTurmasProfessorActivo(idProfessor As Integer, anoLectivo As Integer, anoCurricular123 As Boolean) As DataSet
            ' Class keys are reached through the teacher's active shift assignments. The year
            ' filter applies to the class, and DISTINCT removes repeats from assignments to
            ' several shifts.
            Return TurmasDS(PInts("SELECT DISTINCT oc.fk_turma FROM professorofertaturno po JOIN ofertaturno ot ON ot.pk_ofertaturno = po.fk_ofertaturno " &
                                  "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN turma t ON t.pk_turma = oc.fk_turma " &
                                  "WHERE po.fk_professor = @p AND po.activo AND t.anolectivo = @a", "p", idProfessor, "a", anoLectivo), anoCurricular123)
        End Function

        ''' <summary>
        ''' Builds a DataSet holding a single table of class key and display name. Distinct keeps
        ''' each class once, in first-seen order. An empty list still yields the set with an empty
        ''' table.
        ''' </summary>
        Private Shared Function TurmasDS(ids As List(Of Integer), anoCurricular123 As Boolean) As DataSet
            Dim dt = NovaTabela("Turmas", "IDTurma:Int32", "Turma")
            Dim ts As New TurmaService
            For Each t In ids.Distinct()
                dt.Rows.Add(t, ts.DaNomeDaTurma(t, anoCurricular123))
            Next
            Dim ds As New DataSet
            ds.Tables.Add(dt)
            Return ds
        End Function

    End Class

    Partial Public Class MatriculaService

        ''' <summary>The guardians of the students given in the classes given (paired by position): one key per student, 0 when none.</summary>
        Public Function GetPKEncarregadoEducacao(idsAlunos As List(Of Integer), idsTurmas As List(Of Integer)) As List(Of Integer)
            Dim res As New List(Of Integer)
            ' A null student list gives an empty result. Otherwise the result has exactly one
            ' entry per student position, so res(i) belongs to idsAlunos(i).
            For i = 0 To If(idsAlunos, New List(Of Integer)).Count - 1
                ' A missing class at this position becomes 0, which the query treats as "any
                ' class" through @t = 0.
                Dim t = If(idsTurmas IsNot Nothing AndAlso i < idsTurmas.Count, idsTurmas(i), 0)
                ' Only enrolments that have a guardian are considered. Among those, the one with
                ' the highest key wins when the student has several.
                res.Add(PInt("SELECT fk_encarregadoeducacao FROM matricula WHERE fk_aluno = @a AND (@t = 0 OR fk_turma = @t) AND fk_encarregadoeducacao IS NOT NULL ORDER BY pk_matricula DESC LIMIT 1",
                             "a", idsAlunos(i), "t", t))
            Next
            Return res
        End Function

    End Class

End Namespace
