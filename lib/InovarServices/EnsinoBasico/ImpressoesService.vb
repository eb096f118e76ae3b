Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    ''' <summary>The data of the regular-school maps (mapas) EB013b to EB095.</summary>
    Partial Public Class ImpressoesService

        ''' <summary>Minutes of a lesson line of sumarioturma: from its hours, else 50 per lesson time.</summary>
        Private Const MinutosSumario As String = "coalesce(extract(epoch FROM (nullif(s.horatermo, '')::time - nullif(s.horainicio, '')::time)) / 60, coalesce(s.tempos, 1) * 50)"

        ''' <summary>
        ''' MesesLetivos and MesesReduzidos are parallel arrays. Index i pairs month number
        ''' MesesLetivos(i) with column name MesesReduzidos(i), from September ("setm") to July
        ''' ("jul"). EB086, EB087 and the monthly loops depend on this pairing, so both must keep
        ''' the same length and order. August has no column.
        ''' </summary>
        Private Shared ReadOnly MesesLetivos As Integer() = {9, 10, 11, 12, 1, 2, 3, 4, 5, 6, 7}
        Private Shared ReadOnly MesesReduzidos As String() = {"setm", "out", "nov", "dez", "jan", "fev", "mar", "abr", "mai", "jun", "jul"}

        ''' <summary>The 1st-cycle class grade sheet (EB013b): the grade sheet of the term.</summary>
        Public Function ImprimirMapa013b(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, dataMaxSituacao As Date, lDisciplinas As IEnumerable,
                                         numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean, formatoNome As FormatoNomeAluno,
                                         comAverbamento As Boolean, mostraCF As Boolean) As DataTable
            ' A new EB013 builder is made on each call, and the parameters go through unchanged.
            Return New Impressao.EB013().Listar(pkTurma, periodo, dataInicio, dataTermo, dataMaxSituacao, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarAlfabeticamente, formatoNome, comAverbamento, mostraCF)
        End Function

        ''' <summary>EB013b with the total absences (FTn).</summary>
        Public Function ImprimirMapa013bComFaltasTotais(pkTurma As Integer, periodo As Integer, dataInicio As Date, dataTermo As Date, dataMaxSituacao As Date, lDisciplinas As IEnumerable,
                                                        numPautaTurmaProcesso As Boolean, anoLetivo As Integer, ordenarAlfabeticamente As Boolean, formatoNome As FormatoNomeAluno,
                                                        comAverbamento As Boolean, mostraCF As Boolean) As DataTable
            ' Same as ImprimirMapa013b, but through the builder that adds the total-absence
            ' columns.
            Return New Impressao.EB013_ComFaltasTotais().Listar(pkTurma, periodo, dataInicio, dataTermo, dataMaxSituacao, lDisciplinas, numPautaTurmaProcesso, anoLetivo, ordenarAlfabeticamente, formatoNome, comAverbamento, mostraCF)
        End Function

        ''' <summary>
        ''' The year's grades of an enrolment (biographical record EB014): one row per subject
        ''' with Nota_PrimeiroPeriodo, Nota_SegundoPeriodo, Nota_TerceiroPeriodo ("--" when
        ''' none), the year's absences (FaltasJustificadas, FaltasInjustificadas); adds the
        ''' grade legend of the class to legenda.
        ''' </summary>
        Public Function ImprimirMapa014(pkMatricula As Integer, pkTurma As Integer, anoLectivo As Integer, inicio As Date, fim As Date, legenda As List(Of String),
                                        acores As Boolean, primeiroCiclo As Boolean) As DataTable
            ' The columns are added in the order the rows at the foot of the loop supply their
            ' values: five strings, then the two absence counts.
            Dim dt As New DataTable("EB014")
            For Each c In {"Disciplina", "Abreviatura", "Nota_PrimeiroPeriodo", "Nota_SegundoPeriodo", "Nota_TerceiroPeriodo"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("FaltasJustificadas", GetType(Integer)) : dt.Columns.Add("FaltasInjustificadas", GetType(Integer))
            ' Index 0, 1 and 2 hold the final (non-interim) grades of terms 1, 2 and 3. Passing
            ' class 0 with the enrolment takes that enrolment's grades in whatever class they were
            ' recorded.
            Dim notas = {Impressao.PautaTurma.Notas(0, 1, 0, False, pkMatricula), Impressao.PautaTurma.Notas(0, 2, 0, False, pkMatricula), Impressao.PautaTurma.Notas(0, 3, 0, False, pkMatricula)}
            ' Absences of the enrolment between inicio and fim, per subject, as {justified,
            ' unjustified}.
            Dim faltas = Impressao.PautaTurma.Faltas(0, inicio, fim, pkMatricula)
            ' The subjects offered to the class, in curricular-matrix order and then by name. The
            ' abbreviation falls back to the full name when nomereduzido is empty.
            For Each d As DataRow In QA("SELECT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS abrev, mc.fk_grupoopcaodisciplinar AS grupo " &
                                          "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "WHERE oc.fk_turma = @t ORDER BY coalesce(mc.ordem, 0), 2", "t", pkTurma).Rows
                ' Uses the same key form as the grade and absence dictionaries
                ' ("matricula|disciplina"), so lookups line up.
                Dim k = Impressao.PautaTurma.Chave(pkMatricula, Db.I(d, "pk_disciplina"))
                Dim f = If(faltas.ContainsKey(k), faltas(k), New Integer() {0, 0})
                ' A subject belonging to an option group is dropped when the student has no grade
                ' in any term and no absences in it. Options he did not take stay off the record,
                ' while ungrouped subjects always show, with "--" and 0.
                If Not IsDBNull(d("grupo")) AndAlso Not notas.Any(Function(n) n.ContainsKey(k)) AndAlso f(0) + f(1) = 0 Then Continue For
                dt.Rows.Add(Db.Str(d, "nome"), Db.Str(d, "abrev"), If(notas(0).ContainsKey(k), notas(0)(k), "--"), If(notas(1).ContainsKey(k), notas(1)(k), "--"),
                            If(notas(2).ContainsKey(k), notas(2)(k), "--"), f(0), f(1))
            Next
            If legenda IsNot Nothing Then
                ' The legend text is split back on "; " into one entry per grade value. An empty
                ' legend adds nothing.
                legenda.AddRange(Impressao.PautaTurma.LegendaNotas(pkTurma).Split(New String() {"; "}, StringSplitOptions.RemoveEmptyEntries))
            End If
            Return dt
        End Function

        ''' <summary>The photograph of a student (imagem.foto, column Foto): one row, none when he has none.</summary>
        Public Function ImprimirFotoAluno(pkAluno As Integer) As DataTable
            ' Takes the most recent photo, the one with the highest pk_imagem. The table is empty
            ' when the student has no stored photo.
            Return Db.Q("SELECT foto AS ""Foto"" FROM imagem WHERE fk_aluno = @a AND foto IS NOT NULL ORDER BY pk_imagem DESC LIMIT 1", "a", pkAluno)
        End Function

        ''' <summary>
        ''' The classes chosen (EB023): per class its year and name, class director, the
        ''' number of students enrolled, active, boys and girls.
        ''' </summary>
        Public Function ImprimirMapa023(turmas As IEnumerable(Of DTOTurmas)) As DataTable
            ' A Nothing list becomes an empty id array, so the query returns no rows.
            Dim ids = If(turmas, New List(Of DTOTurmas)).Select(Function(t) t.PK_Turma).ToArray()
            ' LEFT JOINs give a class with no enrolments a row with zero counts.
            ' NumeroAlunosActivos counts only the situation codes in @act. Sex is matched on its
            ' first letter, case-insensitively, so values other than M/F fall in neither column.
            Return QA("SELECT t.pk_turma AS ""PK_Turma"", coalesce(a.designacao, '') AS ""Ano"", coalesce(t.designacao, '') AS ""Turma"", coalesce(p.nome, '') AS ""DirectorTurma"", " &
                        "count(m.pk_matricula)::int AS ""NumeroAlunos"", count(m.pk_matricula) FILTER (WHERE m.fk_situacaodamatricula = ANY(@act))::int AS ""NumeroAlunosActivos"", " &
                        "count(m.pk_matricula) FILTER (WHERE upper(i.sexo) LIKE 'M%')::int AS ""Rapazes"", count(m.pk_matricula) FILTER (WHERE upper(i.sexo) LIKE 'F%')::int AS ""Raparigas"" " &
                        "FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma " &
                        "LEFT JOIN matricula m ON m.fk_turma = t.pk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE t.pk_turma = ANY(@t) " &
                        "GROUP BY t.pk_turma, a.designacao, t.designacao, p.nome ORDER BY 2, 3", "t", ids, "act", New Integer() {1, 4, 6, 8})
        End Function

        ''' <summary>
        ''' The absences marked in the lessons a teacher summarised between two dates (EB035 /
        ''' EB038): Data, Turma, Disciplina, Numero, NomeAluno, Tipo, Justificada, Tempos.
        ''' </summary>
        Public Function ImprimirMapa038(pkProfessor As Integer, anoLectivo As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            ' An absence is listed only when the teacher has a summary line for the same class,
            ' subject and date. Absences in other subjects or on days he did not summarise stay
            ' out. A missing count of times shows as 1.
            Return QA("SELECT f.data AS ""Data"", trim(coalesce(a.nomeabreviadoparaturma, a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                        "coalesce(d.nomeextenso, '') AS ""Disciplina"", coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(i.nome, '') AS ""NomeAluno"", coalesce(f.tipo, '') AS ""Tipo"", " &
                        "CASE WHEN f.justificada THEN 'Sim' ELSE 'Não' END AS ""Justificada"", coalesce(f.tempos, 1) AS ""Tempos"" " &
                        "FROM sumarioturma s JOIN turma t ON t.pk_turma = s.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                        "JOIN matricula m ON m.fk_turma = s.fk_turma JOIN faltaaluno f ON f.fk_matricula = m.pk_matricula AND f.fk_disciplina = s.fk_disciplina AND f.data = s.data " &
                        "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina " &
                        "WHERE s.fk_professor = @p AND t.anolectivo = @a AND s.data >= @i AND s.data <= @f " &
                        "ORDER BY f.data, 2, 3, 4", "p", pkProfessor, "a", anoLectivo, "i", dataInicio.Date, "f", dataTermo.Date)
        End Function

        ''' <summary>
        ''' The summaries of a teacher's non-teaching activities (sumarioactividadenaolectiva; pkCargo the activity, 0 all) between two dates
        ''' (EB054): Cargo, Data, Docente, NumSumario, Tempo ("hh:mm - hh:mm"), TextoSumario,
        ''' Faltas ("Sim" when the teacher missed it); horaInicioHoraTermo adds the hours to Tempo.
        ''' </summary>
        Public Function ImprimirMapa054(pkProfessor As Integer, pkCargo As Integer, dataInicio As Date, dataTermo As Date, horaInicioHoraTermo As Boolean) As DataTable
            ' With @h the time reads "start - end", otherwise the start time alone. Casting the
            ' dates to date makes the day range inclusive whatever the time part.
            Return QA("SELECT coalesce(c.descricao, '') AS ""Cargo"", s.data::date AS ""Data"", coalesce(p.nome, '') AS ""Docente"", coalesce(s.numero, 0) AS ""NumSumario"", " &
                        "CASE WHEN @h THEN coalesce(s.horainicio, '') || ' - ' || coalesce(s.horatermo, '') ELSE coalesce(s.horainicio, '') END AS ""Tempo"", " &
                        "coalesce(s.sumario, '') AS ""TextoSumario"", CASE WHEN coalesce(s.faltou, false) THEN 'Sim' ELSE '' END AS ""Faltas"" " &
                        "FROM sumarioactividadenaolectiva s LEFT JOIN actividadenaolectiva c ON c.pk_actividadenaolectiva = s.fk_actividadenaolectiva LEFT JOIN professor p ON p.pk_professor = s.fk_professor " &
                        "WHERE s.fk_professor = @p AND (@c = 0 OR s.fk_actividadenaolectiva = @c) AND s.data::date >= @i AND s.data::date <= @f ORDER BY 1, s.data, s.horainicio",
                        "p", pkProfessor, "c", pkCargo, "i", dataInicio.Date, "f", dataTermo.Date, "h", horaInicioHoraTermo)
        End Function

        ''' <summary>
        ''' Hours taught in a class between two dates (EB083): per subject and teacher,
        ''' Disciplina, Docente, Aulas (lessons), Tempos, Horas.
        ''' </summary>
        Public Function ImprimirMapa083(pkTurma As Integer, dataInicio As Date, dataTermo As Date) As DataTable
            ' Aulas counts summary lines, and Tempos sums their times, 1 when missing. Horas sums
            ' the minutes of each line and divides by 60. For example, lines of 90 and 45 minutes
            ' give round(135/60, 2) = 2.25.
            Return QA("SELECT coalesce(d.nomeextenso, '') AS ""Disciplina"", coalesce(p.nome, '') AS ""Docente"", count(*)::int AS ""Aulas"", sum(coalesce(s.tempos, 1))::int AS ""Tempos"", " &
                        "round((sum(" & MinutosSumario & ") / 60)::numeric, 2)::float8 AS ""Horas"" FROM sumarioturma s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina " &
                        "LEFT JOIN professor p ON p.pk_professor = s.fk_professor WHERE s.fk_turma = @t AND s.data >= @i AND s.data <= @f GROUP BY d.nomeextenso, p.nome ORDER BY 1, 2",
                        "t", pkTurma, "i", dataInicio.Date, "f", dataTermo.Date)
        End Function

        ''' <summary>
        ''' Hours attended per subject (EB084): one row per student, Numero, NomeAluno, then for
        ''' each subject n of the list Tn (lesson times attended) and Hn (hours attended); the
        ''' pseudo-subject -9999 (ECT) counts the lessons of all subjects; DiasAssistidos counts
        ''' the days with at least numHorasMinimo hours attended.
        ''' </summary>
        Public Function ImprimirMapa084(lDisciplinas As IEnumerable, pkTurma As Integer, dataInicio As Date, dataTermo As Date, ordenarAlfabeticamente As Boolean,
                                        numHorasMinimo As Integer, nomeAbreviado As Boolean, alunos As IEnumerable(Of Integer), incluirECT As Boolean) As DataTable
            ' The subjects' positions in this list become the column suffixes: the first subject
            ' is T1/H1, and so on.
            Dim discs = Impressao.PautaTurma.Disciplinas(lDisciplinas)
            Dim dt As New DataTable("EB084")
            dt.Columns.Add("PK_Matricula", GetType(Integer)) : dt.Columns.Add("Numero", GetType(Integer)) : dt.Columns.Add("NomeAluno", GetType(String))
            For n = 1 To discs.Count
                dt.Columns.Add("T" & n, GetType(Integer)) : dt.Columns.Add("H" & n, GetType(Double))
            Next
            dt.Columns.Add("TotalHoras", GetType(Double)) : dt.Columns.Add("DiasAssistidos", GetType(Integer))
            ' All summarised lessons of the class in the range, each with its minutes from the
            ' summary hours or 50 per time.
            Dim aulas = QA("SELECT s.fk_disciplina, s.data, coalesce(s.tempos, 1) AS tempos, " & MinutosSumario & " AS minutos FROM sumarioturma s " &
                             "WHERE s.fk_turma = @t AND s.data >= @i AND s.data <= @f", "t", pkTurma, "i", dataInicio.Date, "f", dataTermo.Date)
            ' Absence times per enrolment, subject and day, so one lesson is matched against one
            ' summed value.
            Dim faltas = QA("SELECT f.fk_matricula, f.fk_disciplina, f.data, sum(coalesce(f.tempos, 1))::int AS tempos FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula " &
                              "WHERE m.fk_turma = @t AND f.data >= @i AND f.data <= @f GROUP BY 1, 2, 3", "t", pkTurma, "i", dataInicio.Date, "f", dataTermo.Date)
            ' A Nothing or empty filter keeps every student. The filter holds student ids
            ' (fk_aluno), not enrolments.
            Dim filtro = If(alunos Is Nothing, Nothing, alunos.ToList())
            ' Enrolments dated up to dataTermo. The number is the class order number, because
            ' numProcesso is False.
            For Each a As DataRow In Impressao.PautaTurma.Alunos(pkTurma, dataTermo, False, ordenarAlfabeticamente).Rows
                If filtro IsNot Nothing AndAlso filtro.Count > 0 AndAlso Not filtro.Contains(Db.I(a, "fk_aluno")) Then Continue For
                Dim mat = Db.I(a, "pk_matricula")
                Dim r = dt.NewRow()
                r("PK_Matricula") = mat : r("Numero") = Db.I(a, "numero")
                r("NomeAluno") = Impressao.PautaTurma.NomeAluno(Db.Str(a, "nome"), If(nomeAbreviado, FormatoNomeAluno.Abreviado, FormatoNomeAluno.Completo))
                Dim total = 0.0
                Dim porDia As New Dictionary(Of Date, Double)
                For n = 1 To discs.Count
                    Dim id = discs(n - 1).Id
                    Dim tempos = 0, minutos = 0.0
                    For Each s As DataRow In aulas.Rows
                        ' The pseudo-subject -9999 takes every lesson, and a real subject only its
                        ' own.
                        If id <> -9999 AndAlso Db.I(s, "fk_disciplina") <> id Then Continue For
                        Dim dia = Db.D(s, "data"), disc = Db.I(s, "fk_disciplina")
                        Dim t = Db.I(s, "tempos")
                        ' Matches absences of this enrolment in the lesson's own subject on its
                        ' day. For -9999 each lesson still subtracts only the absences of its real
                        ' subject.
                        Dim falt = faltas.Rows.Cast(Of DataRow)().Where(Function(x) Db.I(x, "fk_matricula") = mat AndAlso Db.I(x, "fk_disciplina") = disc AndAlso Db.D(x, "data") = dia).Sum(Function(x) Db.I(x, "tempos"))
                        ' Absence times above the lesson's times are clamped, so attendance never
                        ' goes negative.
                        Dim assist = Math.Max(0, t - falt)
                        ' Minutes attended are in proportion to times attended. A 90-minute lesson
                        ' of 2 times with 1 missed gives 90 × 1 / 2 = 45. A lesson of 0 times
                        ' gives 0.
                        Dim min = If(t = 0, 0, Convert.ToDouble(s("minutos")) * assist / t)
                        tempos += assist : minutos += min
                        ' Only real subjects feed the per-day sums. The pseudo-subject, which
                        ' sweeps the lessons of every subject, would otherwise add those minutes a
                        ' second time.
                        If id <> -9999 Then porDia(dia) = If(porDia.ContainsKey(dia), porDia(dia), 0) + min
                    Next
                    r("T" & n) = tempos : r("H" & n) = Math.Round(minutos / 60, 2)
                    ' For the same reason TotalHoras leaves out the -9999 column.
                    If id <> -9999 Then total += minutos
                Next
                r("TotalHoras") = Math.Round(total / 60, 2)
                ' A day counts when its minutes reach the minimum. With numHorasMinimo 4, a day of
                ' 270 minutes (4.5 h) counts and one of 230 minutes (3.83 h) does not.
                r("DiasAssistidos") = porDia.Values.Where(Function(m) m / 60 >= numHorasMinimo).Count()
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Daily hours attended (EB085, EB088): one row per student (Processo, NumeroProcesso,
        ''' Nome), then PrimeiroDia .. for the days given, the hours attended that day (a day
        ''' below the minimum hours counts 0 when comHorasMinimas); Total. ECT lessons (subject
        ''' abbreviation ECT) count when incluirECT, alone when apenasECT; recovered absences
        ''' count as attended when considerarRecuperadas; Saturdays only when comSabado.
        ''' </summary>
        Public Function ImprimirMapa085e088(pkTurma As Integer, dias As IEnumerable(Of Date), numPautaTurmaProcesso As Boolean, ordenarAlfabeticamente As Boolean,
                                            comHorasMinimas As Boolean, incluirECT As Boolean, apenasECT As Boolean, considerarRecuperadas As Boolean,
                                            Optional comSabado As Boolean = True) As DataTable
            ' The ordinal names give the day columns (PrimeiroDia, SegundoDia, ...). There are 31
            ' of them, so at most 31 days get a column.
            Dim ordinais = {"Primeiro", "Segundo", "Terceiro", "Quarto", "Quinto", "Sexto", "Setimo", "Oitavo", "Nono", "Decimo", "DecimoPrimeiro", "DecimoSegundo", "DecimoTerceiro",
                            "DecimoQuarto", "DecimoQuinto", "DecimoSexto", "DecimoSetimo", "DecimoOitavo", "DecimoNono", "Vigesimo", "VigesimoPrimeiro", "VigesimoSegundo", "VigesimoTerceiro",
                            "VigesimoQuarto", "VigesimoQuinto", "VigesimoSexto", "VigesimoSetimo", "VigesimoOitavo", "VigesimoNono", "Trigesimo", "TrigesimoPrimeiro"}
            ' Saturdays are dropped unless comSabado. The rest are sorted, so PrimeiroDia is the
            ' earliest date.
            Dim lista = dias.Where(Function(d) comSabado OrElse d.DayOfWeek <> DayOfWeek.Saturday).OrderBy(Function(d) d).ToList()
            Dim dt As New DataTable("EB085")
            ' The name also as NomeAluno, the column the monthly map (EB218) reads, as in the professional hours map.
            dt.Columns.Add("Processo", GetType(Integer)) : dt.Columns.Add("NumeroProcesso", GetType(Integer)) : dt.Columns.Add("Nome", GetType(String)) : dt.Columns.Add("NomeAluno", GetType(String))
            ' Days past the 31st in the list get no column and are not counted in Total.
            For n = 0 To Math.Min(lista.Count, ordinais.Length) - 1
                dt.Columns.Add(ordinais(n) & "Dia", GetType(Double))
            Next
            dt.Columns.Add("Total", GetType(Double))
            ' The largest minimum of the class's school configuration, 0 when none. A zero turns
            ' the minimum-hours rule off.
            Dim minimo = Db.Int("SELECT coalesce(max(numerohorasminimodia), 0) FROM configuracao c JOIN turma t ON t.fk_escola = c.fk_escola WHERE t.pk_turma = @t", "t", pkTurma)
            ' ect is true when the subject's short name is ECT in any letter case. Lessons with no
            ' subject get false.
            Dim aulas = QA("SELECT s.fk_disciplina, s.data, coalesce(s.tempos, 1) AS tempos, " & MinutosSumario & " AS minutos, upper(coalesce(d.nomereduzido, '')) = 'ECT' AS ect " &
                             "FROM sumarioturma s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina WHERE s.fk_turma = @t AND s.data = ANY(@d)", "t", pkTurma, "d", lista.ToArray())
            ' With considerarRecuperadas, recovered absences add 0 times, so those lessons count
            ' as attended.
            Dim faltas = QA("SELECT f.fk_matricula, f.fk_disciplina, f.data, sum(CASE WHEN @r AND coalesce(f.recuperada, false) THEN 0 ELSE coalesce(f.tempos, 1) END)::int AS tempos " &
                              "FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula WHERE m.fk_turma = @t AND f.data = ANY(@d) GROUP BY 1, 2, 3",
                              "t", pkTurma, "d", lista.ToArray(), "r", considerarRecuperadas)
            ' Date.MaxValue takes every enrolment whatever its date. numPautaTurmaProcesso chooses
            ' whether "numero" is the process number or the class order number.
            For Each a As DataRow In Impressao.PautaTurma.Alunos(pkTurma, Date.MaxValue, numPautaTurmaProcesso, ordenarAlfabeticamente).Rows
                Dim mat = Db.I(a, "pk_matricula")
                Dim r = dt.NewRow()
                ' Processo holds the number chosen for the sheet, while NumeroProcesso always
                ' holds the process number.
                r("Processo") = Db.I(a, "numero") : r("NumeroProcesso") = Db.I(a, "processo") : r("Nome") = Db.Str(a, "nome") : r("NomeAluno") = r("Nome")
                Dim total = 0.0
                For n = 0 To Math.Min(lista.Count, ordinais.Length) - 1
                    Dim dia = lista(n)
                    Dim minutos = 0.0
                    For Each s As DataRow In aulas.Rows
                        ' Compares dates only, so a time part on either side does not hide a
                        ' lesson.
                        If Db.D(s, "data").Date <> dia.Date Then Continue For
                        Dim ect = Db.B(s, "ect")
                        ' ECT lessons are skipped unless incluirECT or apenasECT is set. With
                        ' apenasECT every other lesson is skipped, so ECT is counted alone.
                        If (ect AndAlso Not incluirECT AndAlso Not apenasECT) OrElse (apenasECT AndAlso Not ect) Then Continue For
                        Dim disc = Db.I(s, "fk_disciplina"), t = Db.I(s, "tempos")
                        Dim falt = faltas.Rows.Cast(Of DataRow)().Where(Function(x) Db.I(x, "fk_matricula") = mat AndAlso Db.I(x, "fk_disciplina") = disc AndAlso Db.D(x, "data").Date = dia.Date).Sum(Function(x) Db.I(x, "tempos"))
                        ' The t > 0 guard avoids dividing by zero. Missed times beyond the
                        ' lesson's times count as 0 attended.
                        If t > 0 Then minutos += Convert.ToDouble(s("minutos")) * Math.Max(0, t - falt) / t
                    Next
                    Dim horas = Math.Round(minutos / 60, 2)
                    ' The rounded hours are compared with the minimum. With a minimum of 5, a day
                    ' of 4.75 h becomes 0, and that 0 is what goes into Total.
                    If comHorasMinimas AndAlso minimo > 0 AndAlso horas < minimo Then horas = 0
                    r(ordinais(n) & "Dia") = horas
                    total += horas
                Next
                ' Total is the sum of the day values after rounding and after the minimum rule.
                r("Total") = total
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Yearly hours taught in a class per teacher and subject (EB086): Docente, Disciplina,
        ''' the hours of each school month (setm, out, ..., jul) and Total.
        ''' </summary>
        Public Function ImprimirMapa086(pkTurma As Integer) As DataTable
            ' Builds one column per school month from the parallel arrays, each summing only that
            ' month's lines through FILTER. For index 0 this is the month-9 sum named "setm". A
            ' month without lessons gives 0.
            Dim cols = String.Join(", ", MesesLetivos.Select(Function(m, ix) "round((coalesce(sum(" & MinutosSumario & ") FILTER (WHERE extract(month FROM s.data) = " & m & "), 0) / 60)::numeric, 2)::float8 AS """ & MesesReduzidos(ix) & """"))
            Return QA("SELECT coalesce(p.nome, '') AS ""Docente"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " & cols & ", round((sum(" & MinutosSumario & ") / 60)::numeric, 2)::float8 AS ""Total"" " &
                        "FROM sumarioturma s LEFT JOIN professor p ON p.pk_professor = s.fk_professor LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina " &
                        "WHERE s.fk_turma = @t GROUP BY p.nome, d.nomeextenso ORDER BY 1, 2", "t", pkTurma)
        End Function

        ''' <summary>Hours attended by a student per school month from his class's lessons and his absences (in minutes).</summary>
        Private Function MinutosAssistidosPorMes(pkTurma As Integer) As Dictionary(Of String, Double)
            Dim d As New Dictionary(Of String, Double)
            ' Absences are summed per enrolment, subject and day before the join, so each lesson
            ' meets at most one absence row and is not repeated. Each lesson's minutes are scaled
            ' by times attended over times given; greatest(..., 1) guards a lesson of 0 times.
            ' Keys are "matricula|month".
            For Each r As DataRow In QA("SELECT m.pk_matricula, extract(month FROM s.data)::int AS mes, sum(" & MinutosSumario & " * greatest(0, coalesce(s.tempos, 1) - coalesce(f.tempos, 0)) / greatest(coalesce(s.tempos, 1), 1))::float8 AS minutos " &
                                          "FROM sumarioturma s JOIN matricula m ON m.fk_turma = s.fk_turma " &
                                          "LEFT JOIN (SELECT fk_matricula, fk_disciplina, data, sum(coalesce(tempos, 1)) AS tempos FROM faltaaluno GROUP BY 1, 2, 3) f " &
                                          "ON f.fk_matricula = m.pk_matricula AND f.fk_disciplina = s.fk_disciplina AND f.data = s.data " &
                                          "WHERE s.fk_turma = @t GROUP BY 1, 2", "t", pkTurma).Rows
                ' The key has the same "pk|month" form that EB087 and EB092 build for their
                ' lookups.
                d(Db.I(r, "pk_matricula") & "|" & Db.I(r, "mes")) = Convert.ToDouble(r("minutos"))
            Next
            Return d
        End Function

        ''' <summary>
        ''' Yearly hours attended by the students of a class (EB087): Numero, Nome, the hours of
        ''' each school month (setm, out, ..., jul) and Total.
        ''' </summary>
        Public Function ImprimirMapa087(pkTurma As Integer, numPautaTurmaProcesso As Boolean, ordenarAlfabeticamente As Boolean) As DataTable
            Dim dt As New DataTable("EB087")
            dt.Columns.Add("Numero", GetType(Integer)) : dt.Columns.Add("Nome", GetType(String))
            For Each m In MesesReduzidos
                dt.Columns.Add(m, GetType(Double))
            Next
            dt.Columns.Add("Total", GetType(Double))
            ' Read once for the whole class and looked up per student and month.
            Dim minutos = MinutosAssistidosPorMes(pkTurma)
            ' Date.MaxValue takes every enrolment of the class whatever its date.
            For Each a As DataRow In Impressao.PautaTurma.Alunos(pkTurma, Date.MaxValue, numPautaTurmaProcesso, ordenarAlfabeticamente).Rows
                Dim r = dt.NewRow()
                r("Numero") = Db.I(a, "numero") : r("Nome") = Db.Str(a, "nome")
                Dim total = 0.0
                For ix = 0 To MesesLetivos.Length - 1
                    Dim k = Db.I(a, "pk_matricula") & "|" & MesesLetivos(ix)
                    ' A month with no key, for example one without lessons, shows 0 hours.
                    Dim h = If(minutos.ContainsKey(k), Math.Round(minutos(k) / 60, 2), 0)
                    r(MesesReduzidos(ix)) = h : total += h
                Next
                r("Total") = total
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Absence statistics of the school year's classes between two dates (EB089): per
        ''' class, Turma, NumeroAlunos, FaltasJustificadas, FaltasInjustificadas, TotalFaltas
        ''' and the average per student.
        ''' </summary>
        Public Function ImprimirMapa089(dataInicio As Date, dataTermo As Date, anoLectivo As Integer) As DataTable
            Return QA("SELECT trim(coalesce(a.nomeabreviadoparaturma, a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                        "(SELECT count(*) FROM matricula m2 WHERE m2.fk_turma = t.pk_turma)::int AS ""NumeroAlunos"", " &
                        "coalesce(sum(coalesce(f.tempos, 1)) FILTER (WHERE f.justificada), 0)::int AS ""FaltasJustificadas"", " &
                        "coalesce(sum(coalesce(f.tempos, 1)) FILTER (WHERE NOT coalesce(f.justificada, false)), 0)::int AS ""FaltasInjustificadas"", " &
                        "coalesce(sum(coalesce(f.tempos, 1)), 0)::int AS ""TotalFaltas"", " &
                        "round((coalesce(sum(coalesce(f.tempos, 1)), 0)::numeric / greatest((SELECT count(*) FROM matricula m3 WHERE m3.fk_turma = t.pk_turma), 1)), 2)::float8 AS ""MediaPorAluno"" " &
                        "FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano LEFT JOIN matricula m ON m.fk_turma = t.pk_turma " &
                        "LEFT JOIN faltaaluno f ON f.fk_matricula = m.pk_matricula AND f.data >= @i AND f.data <= @f " &
                        "WHERE t.anolectivo = @a GROUP BY t.pk_turma, a.nomeabreviadoparaturma, a.designacao, t.designacao ORDER BY 1", "i", dataInicio.Date, "f", dataTermo.Date, "a", anoLectivo)
        End Function

        ''' <summary>
        ''' Hours attended with monthly totals (EB092) in the half-year chosen (1: September to
        ''' December, 2: January to July): Numero, Nome, Mes1 .. Mes7, Total (months below the
        ''' school's minimum hours a day times the school days count 0 when validarMinimoHoras).
        ''' </summary>
        Public Function ImprimirMapa092(pkTurma As Integer, periodo As Object, numPautaTurmaProcesso As Boolean, ordenarAlfabeticamente As Boolean, validarMinimoHoras As Boolean) As DataTable
            ' Half-year 1 gives September to December. Any other value gives January to July.
            Dim meses = If(CInt(periodo) = 1, {9, 10, 11, 12}, {1, 2, 3, 4, 5, 6, 7})
            Dim dt As New DataTable("EB092")
            dt.Columns.Add("Numero", GetType(Integer)) : dt.Columns.Add("Nome", GetType(String))
            For n = 1 To 7
                dt.Columns.Add("Mes" & n, GetType(Double))
            Next
            dt.Columns.Add("Total", GetType(Double))
            ' The monthly attended minutes are read once for the class and then looked up per
            ' student and month.
            Dim minutos = MinutosAssistidosPorMes(pkTurma)
            ' The school's minimum hours a day, 0 when none. A zero turns the monthly check off.
            Dim minimo = Db.Int("SELECT coalesce(max(numerohorasminimodia), 0) FROM configuracao c JOIN turma t ON t.fk_escola = c.fk_escola WHERE t.pk_turma = @t", "t", pkTurma)
            ' The school days of a month are the distinct dates on which the class has summaries.
            Dim diasPorMes = QA("SELECT extract(month FROM data)::int AS mes, count(DISTINCT data)::int AS dias FROM sumarioturma WHERE fk_turma = @t GROUP BY 1", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(x) Db.I(x, "mes"), Function(x) Db.I(x, "dias"))
            For Each a As DataRow In Impressao.PautaTurma.Alunos(pkTurma, Date.MaxValue, numPautaTurmaProcesso, ordenarAlfabeticamente).Rows
                Dim r = dt.NewRow()
                r("Numero") = Db.I(a, "numero") : r("Nome") = Db.Str(a, "nome")
                Dim total = 0.0
                For n = 1 To 7
                    ' In the first half-year, Mes5 to Mes7 have no month and are left null instead
                    ' of 0.
                    If n > meses.Length Then r("Mes" & n) = DBNull.Value : Continue For
                    Dim k = Db.I(a, "pk_matricula") & "|" & meses(n - 1)
                    Dim h = If(minutos.ContainsKey(k), Math.Round(minutos(k) / 60, 2), 0)
                    Dim dias = If(diasPorMes.ContainsKey(meses(n - 1)), diasPorMes(meses(n - 1)), 0)
                    ' The month's minimum is the daily minimum times its school days. With a
                    ' minimum of 5 and 20 days, 95.5 h falls below 100 h and becomes 0.
                    If validarMinimoHoras AndAlso minimo > 0 AndAlso h < minimo * dias Then h = 0
                    r("Mes" & n) = h : total += h
                Next
                r("Total") = total
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>The final grades of the student in the last year of the 2nd cycle (certificate EB094).</summary>
        Public Function ImprimirMapa094(pkAluno As Integer, soDisciplinasComNotas As Boolean) As DataTable
            Return NotasFinaisDoCiclo(pkAluno, 2, soDisciplinasComNotas)
        End Function

        ''' <summary>The final grades of the student in the last year of the 3rd cycle (certificate EB095).</summary>
        Public Function ImprimirMapa095(pkAluno As Integer, soDisciplinasComNotas As Boolean) As DataTable
            Return NotasFinaisDoCiclo(pkAluno, 3, soDisciplinasComNotas)
        End Function

        ''' <summary>
        ''' Disciplina, Nota (the 3rd-term grade, also written out in NotaExtenso), Ano and
        ''' AnoLectivo for the subjects of the student's last enrolment in a cycle (the level
        ''' whose years are named "n.º Ciclo": 2nd cycle = years 5-6, 3rd = 7-9), each row with the
        ''' student's path in the cycle: FezNivelEnsinoTodo (enrolled in every year of the cycle),
        ''' AnoLectivoConclusao (school year of that last enrolment), Matriculado (it is active or
        ''' concluded), PIEF (an enrolment of the cycle in the PIEF path) and AnoLectivo5Ano ..
        ''' AnoLectivo9Ano (the school year in which that year was concluded, 0 when not).
        ''' </summary>
        Private Function NotasFinaisDoCiclo(pkAluno As Integer, ciclo As Integer, soComNotas As Boolean) As DataTable
            ' Cycle 2 covers years 5 and 6, and any other value years 7 to 9.
            Dim anos = If(ciclo = 2, New Integer() {5, 6}, New Integer() {7, 8, 9})
            ' The year is read from the leading digits of the year name, so "7.º Ano" gives 7, and
            ' names without leading digits match no year. The row kept is from the latest school
            ' year, then the highest enrolment id.
            Dim m = QA("SELECT m.pk_matricula, m.fk_turma, t.anolectivo, coalesce(a.designacao, '') AS ano FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                         "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                         "WHERE m.fk_aluno = @a AND substring(a.designacao FROM '^[0-9]+')::int = ANY(@anos) ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1",
                         "a", pkAluno, "anos", anos)
            Dim dt As New DataTable("Certificado")
            For Each c In {"Disciplina", "Nota", "NotaExtenso", "Ano"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("AnoLectivo", GetType(Integer))
            For Each c In {"FezNivelEnsinoTodo", "Matriculado", "PIEF"}
                dt.Columns.Add(c, GetType(Boolean))
            Next
            dt.Columns.Add("AnoLectivoConclusao", GetType(Integer))
            For Each a In anos
                dt.Columns.Add("AnoLectivo" & a & "Ano", GetType(Integer))
            Next
            ' With no enrolment in the cycle the table still carries all its columns, just no
            ' rows.
            If m.Rows.Count = 0 Then Return dt
            Dim mr = m.Rows(0)
            ' One row per year of the cycle the student was enrolled in: the latest school year in
            ' which it was concluded (null when never), and whether any enrolment of that year was
            ' PIEF.
            Dim percurso = QA("SELECT substring(a.designacao FROM '^[0-9]+')::int AS ano, max(t.anolectivo) FILTER (WHERE m.fk_situacaodamatricula = @c) AS concluido, " &
                                "bool_or(coalesce(m.alunopief, false)) AS pief FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                                "JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                                "WHERE m.fk_aluno = @a AND substring(a.designacao FROM '^[0-9]+')::int = ANY(@anos) GROUP BY 1",
                                "a", pkAluno, "anos", anos, "c", CInt(SituacaoMatricula.Concluido)).Rows.Cast(Of DataRow)().ToList()
            Dim situacao = Db.Int("SELECT coalesce(fk_situacaodamatricula, 0) FROM matricula WHERE pk_matricula = @m", "m", Db.I(mr, "pk_matricula"))
            ' True when each year of the cycle has at least one enrolment, whatever its situation.
            Dim todo = anos.All(Function(a) percurso.Any(Function(r) Db.I(r, "ano") = a))
            Dim pief = percurso.Any(Function(r) Db.B(r, "pief"))
            ' One value per year, in the same order as the AnoLectivoNAno columns added above, and
            ' 0 when the year has no enrolment.
            Dim concluidos = anos.Select(Function(a) percurso.Where(Function(r) Db.I(r, "ano") = a).Select(Function(r) Db.I(r, "concluido")).DefaultIfEmpty(0).First()).Cast(Of Object)().ToArray()
            Dim extenso = {"Zero", "Um", "Dois", "Três", "Quatro", "Cinco"}
            ' The 3rd-term grades of the last enrolment, taken from whichever class holds them.
            Dim notas = Impressao.PautaTurma.Notas(0, 3, 0, False, Db.I(mr, "pk_matricula"))
            For Each d As DataRow In QA("SELECT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                          "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t ORDER BY coalesce(mc.ordem, 0), 2", "t", Db.I(mr, "fk_turma")).Rows
                Dim k = Impressao.PautaTurma.Chave(Db.I(mr, "pk_matricula"), Db.I(d, "pk_disciplina"))
                Dim nota = If(notas.ContainsKey(k), notas(k), "")
                ' With soComNotas, subjects without a 3rd-term grade are left out.
                If soComNotas AndAlso nota = "" Then Continue For
                Dim v As Integer
                ' The values follow the column order: Disciplina, Nota, NotaExtenso, Ano,
                ' AnoLectivo, FezNivelEnsinoTodo, Matriculado, PIEF, AnoLectivoConclusao, then the
                ' years. A whole number 0 to 5 is written out, so "4" gives "Quatro", while "12"
                ' or "B" is copied as it is.
                dt.Rows.Add(New Object() {Db.Str(d, "nome"), nota, If(Integer.TryParse(nota, v) AndAlso v >= 0 AndAlso v <= 5, extenso(v), nota), Db.Str(mr, "ano"), Db.I(mr, "anolectivo"),
                             todo, situacao = SituacaoMatricula.Ativo OrElse situacao = SituacaoMatricula.Concluido, pief, Db.I(mr, "anolectivo")}.Concat(concluidos).ToArray())
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The student's records of participation (registoparticipacao: clubs, duties,
        ''' projects) in the school years of a level (all when nivel is 0; the professional
        ''' school's records too when temProfissional): AnoLectivo, Tipo, Descricao, Escola.
        ''' </summary>
        Public Shared Function GetDTRegistoParticipacao(pkAluno As Integer, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean,
                                                        apenasValidados As Boolean, nivel As Integer) As DataTable
            ' Records with no level pass any level filter. Professional records need
            ' temProfissional, and with apenasValidados a null validado counts as validated. The
            ' school year text comes from the general school-year table when it has one, else it
            ' is the year number.
            Return QA("SELECT coalesce(al.anolectivo, r.anolectivo::text, '') AS ""AnoLectivo"", coalesce(r.tipo, '') AS ""Tipo"", coalesce(r.descricao, '') AS ""Descricao"", " &
                        "CASE WHEN coalesce(r.profissional, false) THEN @ep ELSE '' END AS ""Escola"" FROM registoparticipacao r LEFT JOIN anolectivo al ON al.ano = r.anolectivo AND al.fk_escola IS NULL " &
                        "WHERE r.fk_aluno = @a AND (@n = 0 OR r.fk_nivelensino = @n OR r.fk_nivelensino IS NULL) AND (@p OR NOT coalesce(r.profissional, false)) " &
                        "AND (NOT @v OR coalesce(r.validado, true)) ORDER BY r.anolectivo, r.tipo",
                        "a", pkAluno, "n", nivel, "p", temProfissional, "v", apenasValidados, "ep", If(nomeEscolaProfissional, ""))
        End Function

        ''' <summary>
        ''' The guardians of the students of a class (EB062): Numero, Nº processo, NomeAluno,
        ''' Fk_EncarregadoEducacao, EncarregadoEducacao, Telefone, Telemovel, E-mail, Morada; a guardian
        ''' who represents the class's parents (matricula.representantepais) has his name in
        ''' RepresentanteDosPais and his phone (mobile first) in ContactoEE, empty for the others.
        ''' </summary>
        Public Function ImprimirRelacaoEncarregadosEducacao(pkTurma As Integer, ordenarAlfabeticamente As Boolean, numPautaTurmaProcesso As Boolean) As DataTable
            ' A guardian's name and contact repeat in the two representative columns only for
            ' enrolments marked representantepais. The contact takes the mobile unless it is
            ' empty. Ordering is by name when alphabetic, then by the chosen number.
            Return QA("SELECT CASE WHEN @np THEN coalesce(i.numeroprocesso, 0) ELSE coalesce(m.numeroordemturma, 0) END AS ""Numero"", coalesce(i.numeroprocesso, 0) AS ""Nº processo"", coalesce(i.nome, '') AS ""NomeAluno"", " &
                        "coalesce(e.pk_encarregadoeducacao, 0) AS ""Fk_EncarregadoEducacao"", coalesce(e.nome, '') AS ""EncarregadoEducacao"", coalesce(e.telefone, '') AS ""Telefone"", " &
                        "coalesce(e.telemovel, '') AS ""Telemovel"", coalesce(e.email, '') AS ""E-mail"", coalesce(e.residencia, '') AS ""Morada"", " &
                        "CASE WHEN coalesce(m.representantepais, false) THEN coalesce(e.nome, '') ELSE '' END AS ""RepresentanteDosPais"", " &
                        "CASE WHEN coalesce(m.representantepais, false) THEN coalesce(nullif(e.telemovel, ''), e.telefone, '') ELSE '' END AS ""ContactoEE"" " &
                        "FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao " &
                        "WHERE m.fk_turma = @t ORDER BY CASE WHEN @al THEN i.nome END, 1, 3", "t", pkTurma, "np", numPautaTurmaProcesso, "al", ordenarAlfabeticamente)
        End Function

        ''' <summary>
        ''' Cards of authorisation to leave the school (EB081), two students per row:
        ''' Fk_Aluno_n, NomeAluno_n, NumProc_n, Turma_n, Foto_n (bytes), Autorizacao_n.
        ''' </summary>
        Public Function GetMapaEB081(pkTurma As Integer, ordenarAlfabeticamente As Boolean) As DataTable
            ' No extra columns, so each card carries only the six base fields.
            Return DoisPorLinha(Cartoes(pkTurma, ordenarAlfabeticamente, Nothing), New String() {})
        End Function

        ''' <summary>
        ''' EB081 of the Azores: the cards with the class's entry and exit times for each week
        ''' day (SegundaEntrada_n .. SextaSaida_n, from the class's timetable) and the social
        ''' support level (SextaAse_n).
        ''' </summary>
        Public Function GetMapaEB081_Acores(pkTurma As Integer, inicio As Date, fim As Date) As DataTable
            Dim dias = {"Segunda", "Terca", "Quarta", "Quinta", "Sexta"}
            ' Per ISO week day (1 is Monday), the earliest start and latest end in the class's
            ' timetable give the entry and exit times.
            Dim horario = QA("SELECT extract(isodow from dia)::int AS dia, min(horainicio) AS entrada, max(horatermo) AS saida FROM horario WHERE fk_turma = @t GROUP BY 1", "t", pkTurma)
            ' The cards are in class order, not alphabetical.
            Dim lista = Cartoes(pkTurma, False, Nothing)
            For Each nd In dias
                lista.Columns.Add(nd & "Entrada", GetType(String)) : lista.Columns.Add(nd & "Saida", GetType(String))
            Next
            lista.Columns.Add("SextaAse", GetType(String))
            For Each r As DataRow In lista.Rows
                For ix = 0 To dias.Length - 1
                    ' week days are numbered 1 (Monday) to 7 (Sunday) in the timetable
                    Dim h = horario.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.I(x, "dia") = ix + 1)
                    ' A week day with no timetable rows shows empty times.
                    r(dias(ix) & "Entrada") = If(h Is Nothing, "", Db.Str(h, "entrada"))
                    r(dias(ix) & "Saida") = If(h Is Nothing, "", Db.Str(h, "saida"))
                Next
                ' The level number becomes a letter: 1 gives "Escalão A" and 2 gives "Escalão B"
                ' (character code 64 + level). 0 gives an empty string.
                r("SextaAse") = If(CInt(r("Ase")) > 0, "Escalão " & Chr(64 + CInt(r("Ase"))), "")
            Next
            ' The extra names must match the columns added above, or the copy into the card table
            ' fails.
            Return DoisPorLinha(lista, dias.SelectMany(Function(x) {x & "Entrada", x & "Saida"}).Concat({"SextaAse"}).ToArray())
        End Function

        Private Function Cartoes(pkTurma As Integer, alfabetica As Boolean, dummy As Object) As DataTable
            ' Only enrolments whose situation is one of the codes in @act get a card. Each card
            ' takes the student's most recent photo, and a missing level becomes 0.
            Dim dt = QA("SELECT m.fk_aluno AS ""Fk_Aluno"", coalesce(i.nome, '') AS ""NomeAluno"", coalesce(i.numeroprocesso, 0) AS ""NumProc"", " &
                          "trim(coalesce(a.nomeabreviadoparaturma, a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", " &
                          "(SELECT im.foto FROM imagem im WHERE im.fk_aluno = m.fk_aluno AND im.foto IS NOT NULL ORDER BY im.pk_imagem DESC LIMIT 1) AS ""Foto"", " &
                          "CASE WHEN coalesce(m.autorizasair, false) THEN 'Autorizado a sair da escola' ELSE 'Não autorizado a sair da escola' END AS ""Autorizacao"", " &
                          "coalesce(m.escalaoase, 0) AS ""Ase"" FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                          "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t AND m.fk_situacaodamatricula = ANY(@act) " &
                          "ORDER BY CASE WHEN @al THEN i.nome END, m.numeroordemturma, i.nome", "t", pkTurma, "al", alfabetica, "act", New Integer() {1, 4, 6, 8})
            Return dt
        End Function

        ''' <summary>Puts the cards two per row, each column X of a card as X_1 and X_2.</summary>
        Private Function DoisPorLinha(tab As DataTable, extra As String()) As DataTable
            ' Every name here must be a column of the source table, because its type is copied
            ' into both card columns.
            Dim campos = {"Fk_Aluno", "NomeAluno", "NumProc", "Turma", "Foto", "Autorizacao"}.Concat(extra).ToList()
            Dim dt As New DataTable("Cartoes")
            For Each n In {1, 2}
                For Each c In campos
                    dt.Columns.Add(c & "_" & n, tab.Columns(c).DataType)
                Next
            Next
            ' Each pass of the loop fills one output row with two cards, so 5 cards give 3 rows.
            For ix = 0 To tab.Rows.Count - 1 Step 2
                Dim r = dt.NewRow()
                For Each n In {1, 2}
                    ' With an odd number of cards, the second card of the last row is left null.
                    If ix + n - 1 >= tab.Rows.Count Then Exit For
                    For Each c In campos
                        r(c & "_" & n) = tab.Rows(ix + n - 1)(c)
                    Next
                Next
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

    End Class

    ''' <summary>The data of the maps of support lessons and of class directors (EB055, EB076, EB082).</summary>
    Partial Public Class ImpressoesServiceNovoLayout

        ''' <summary>
        ''' The summaries of a teacher's support lessons in a subject and group between two
        ''' dates (EB055): Data, Disciplina, Docente, NumSumario, Tempo, TextoSumario,
        ''' FaltasAlunos (the absent students' numbers); soComFaltas keeps the lessons with absences.
        ''' </summary>
        Public Function ImprimirMapa055(idProfessor As Integer, idDisciplina As Integer, grupo As String, nomeDisciplina As String, dataDe As Date, dataAte As Date, soComFaltas As Boolean) As DataTable
            ' A non-empty nomeDisciplina replaces the subject's own name. A null group matches
            ' only an empty group. FaltasAlunos lists each absent student as "number name", joined
            ' by ", " in name order.
            Return QA("SELECT s.data AS ""Data"", coalesce(nullif(@nd, ''), d.nomeextenso, '') AS ""Disciplina"", coalesce(p.nome, '') AS ""Docente"", coalesce(s.numero, 0) AS ""NumSumario"", " &
                        "coalesce(s.horainicio, '') || CASE WHEN coalesce(s.horatermo, '') <> '' THEN ' - ' || s.horatermo ELSE '' END AS ""Tempo"", coalesce(s.sumario, '') AS ""TextoSumario"", " &
                        "coalesce((SELECT string_agg(coalesce(m.numeroordemturma::text, '') || ' ' || coalesce(i.nome, ''), ', ' ORDER BY i.nome) FROM faltaapoio f " &
                        "JOIN matricula m ON m.pk_matricula = f.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE f.fk_sumarioapoio = s.pk_sumarioapoio), '') AS ""FaltasAlunos"" " &
                        "FROM sumarioapoio s LEFT JOIN disciplina d ON d.pk_disciplina = s.fk_disciplina LEFT JOIN professor p ON p.pk_professor = s.fk_professor " &
                        "WHERE s.fk_professor = @p AND s.fk_disciplina = @d AND coalesce(s.grupo, '') = coalesce(@g, '') AND s.data >= @i AND s.data <= @f " &
                        "AND (NOT @sf OR EXISTS (SELECT 1 FROM faltaapoio f2 WHERE f2.fk_sumarioapoio = s.pk_sumarioapoio)) ORDER BY s.data, s.horainicio",
                        "p", idProfessor, "d", idDisciplina, "g", If(grupo, ""), "nd", If(nomeDisciplina, ""), "i", dataDe.Date, "f", dataAte.Date, "sf", soComFaltas)
        End Function

        ''' <summary>EB055 for the support lessons of professional courses (the same summaries).</summary>
        Public Function ImprimirMapa055_Profissional(idProfessor As Integer, idDisciplina As Integer, grupo As String, nomeDisciplina As String, dataDe As Date, dataAte As Date) As DataTable
            ' Always lists every lesson, whether or not anyone was absent.
            Return ImprimirMapa055(idProfessor, idDisciplina, grupo, nomeDisciplina, dataDe, dataAte, False)
        End Function

        ''' <summary>
        ''' The class directors' office hours of a school year (EB076): Turma, DirectorTurma,
        ''' DiaSemana, Hora.
        ''' </summary>
        Public Function ImprimirMapa076(anoLectivo As Integer, idEscola As Integer) As DataTable
            ' Day codes 2 to 7 become Monday to Saturday. Any other value, including null, leaves
            ' DiaSemana empty.
            Return QA("SELECT trim(coalesce(a.nomeabreviadoparaturma, a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", coalesce(p.nome, '') AS ""DirectorTurma"", " &
                        "CASE t.diaatendimento WHEN 2 THEN 'Segunda-feira' WHEN 3 THEN 'Terça-feira' WHEN 4 THEN 'Quarta-feira' WHEN 5 THEN 'Quinta-feira' WHEN 6 THEN 'Sexta-feira' " &
                        "WHEN 7 THEN 'Sábado' ELSE '' END AS ""DiaSemana"", coalesce(t.horaatendimento, '') AS ""Hora"" " &
                        "FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma " &
                        "WHERE t.anolectivo = @a AND (@e = 0 OR t.fk_escola = @e) ORDER BY 1", "a", anoLectivo, "e", idEscola)
        End Function

        ''' <summary>
        ''' Attendance of the students of a teacher's individual support group in a subject (EB082, apoioindividualaluno):
        ''' Numero, NomeAluno, Turma, Aulas (support lessons given), Faltas, Assistidas.
        ''' </summary>
        Public Function ImprimeEB082(idProfessor As Integer, idDisciplina As Integer, grupo As String, dataInicio As Date, dataTermo As Date,
                                     ordenarAlfabeticamente As Boolean, numPautaTurmaProcesso As Boolean, anoLectivo As Integer) As DataTable
            ' The CTE holds the support lessons given in the range, so Aulas is the same for every
            ' student of the group. Faltas counts only absences from those lessons, and Assistidas
            ' is the difference: 12 lessons with 3 absences gives 9.
            Return QA("WITH aulas AS (SELECT pk_sumarioapoio FROM sumarioapoio WHERE fk_professor = @p AND fk_disciplina = @d AND coalesce(grupo, '') = @g AND data >= @i AND data <= @f) " &
                        "SELECT CASE WHEN @np THEN coalesce(i.numeroprocesso, 0) ELSE coalesce(m.numeroordemturma, 0) END AS ""Numero"", coalesce(i.nome, '') AS ""NomeAluno"", " &
                        "trim(coalesce(a.nomeabreviadoparaturma, a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", (SELECT count(*) FROM aulas)::int AS ""Aulas"", " &
                        "(SELECT count(*) FROM faltaapoio f WHERE f.fk_matricula = m.pk_matricula AND f.fk_sumarioapoio IN (SELECT pk_sumarioapoio FROM aulas))::int AS ""Faltas"", " &
                        "((SELECT count(*) FROM aulas) - (SELECT count(*) FROM faltaapoio f WHERE f.fk_matricula = m.pk_matricula AND f.fk_sumarioapoio IN (SELECT pk_sumarioapoio FROM aulas)))::int AS ""Assistidas"" " &
                        "FROM apoioindividual ai JOIN apoioindividualaluno aa ON aa.fk_apoioindividual = ai.pk_apoioindividual JOIN matricula m ON m.pk_matricula = aa.fk_matricula " &
                        "JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                        "WHERE ai.fk_professor = @p AND ai.fk_disciplina = @d AND coalesce(ai.grupo, '') = @g AND ai.anolectivo = @a " &
                        "ORDER BY CASE WHEN @al THEN i.nome END, 3, 1", "p", idProfessor, "d", idDisciplina, "g", If(grupo, ""), "i", dataInicio.Date, "f", dataTermo.Date,
                        "np", numPautaTurmaProcesso, "al", ordenarAlfabeticamente, "a", anoLectivo)
        End Function

    End Class

End Namespace
