Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>The timetables of the professional classes (profissional.horario) and the lessons they give.</summary>
    Partial Public Class HorariosService

        ''' <summary>
        ''' Index 0 is a placeholder so that a timetable day number (1 Monday to 6 Saturday) indexes
        ''' its name directly; GrelhaSemana builds its column names from entries 1 to 6 only.
        ''' </summary>
        Private Shared ReadOnly NomesDias As String() = {"", "Segunda", "Terca", "Quarta", "Quinta", "Sexta", "Sabado"}

        ''' <summary>The timetable's lessons of a class (of one teacher, when given) valid on a day of the week (1 Monday to 6 Saturday).</summary>
        Friend Shared Function AulasDoHorario(idTurma As Integer, idProfessor As Integer, idEscola As Integer, anoLectivo As Integer) As DataTable
            ' A zero argument turns off its own filter, so AulasDoHorario(0, 0, 0, 0) returns
            ' every timetable row. The school filter also keeps classes with no school. The
            ' subject falls back from the row's own text (empty counts as missing through nullif)
            ' to the offer's full name, then to empty. Null hours become empty strings so later
            ' grouping and comparisons work on text. Rows come sorted by day, then by start hour
            ' as text.
            Return PQ("SELECT h.pk_horario, h.fk_turma, h.fk_professor, h.dia, coalesce(h.horainicio, '') AS horainicio, coalesce(h.horatermo, '') AS horatermo, h.fk_ofertaturno, h.datainicio, h.datafim, " &
                      "coalesce(nullif(h.disciplina, ''), x.nomeextenso, '') AS disciplina, coalesce(p.nome, '') AS professor, coalesce(p.nomereduzido, '') AS nomereduzido, coalesce(t.designacao, '') AS turma, " &
                      "coalesce(s.abreviatura, '') AS sala FROM horario h JOIN turma t ON t.pk_turma = h.fk_turma LEFT JOIN professor p ON p.pk_professor = h.fk_professor " &
                      "LEFT JOIN ofertaturno ot ON ot.pk_ofertaturno = h.fk_ofertaturno LEFT JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular " &
                      "LEFT JOIN sala s ON s.pk_sala = h.fk_sala " &
                      "WHERE (@t = 0 OR h.fk_turma = @t) AND (@p = 0 OR h.fk_professor = @p) AND (@a = 0 OR t.anolectivo = @a) AND (@e = 0 OR t.fk_escola = @e OR t.fk_escola IS NULL) " &
                      "ORDER BY h.dia, h.horainicio", "t", idTurma, "p", idProfessor, "a", anoLectivo, "e", idEscola)
        End Function

        ''' <summary>
        ''' A timetable row applies on a date only when the date lies inside its optional
        ''' datainicio..datafim range, compared by calendar day with a missing end left open, and
        ''' the row's day number matches the date's weekday.
        ''' </summary>
        Private Shared Function ValidaNoDia(r As DataRow, dia As Date) As Boolean
            Dim i = RDN(r, "datainicio"), f = RDN(r, "datafim")
            If i.HasValue AndAlso dia < i.Value.Date Then Return False
            If f.HasValue AndAlso dia > f.Value.Date Then Return False
            ' DayOfWeek counts Sunday as 0, so adding 6 and taking Mod 7 moves Monday to 0, and
            ' the +1 gives Monday 1 to Saturday 6 and Sunday 7. For example, a Wednesday (3) gives
            ' (3 + 6) Mod 7 + 1 = 3. A Sunday never matches a row numbered 1 to 6.
            Return RI(r, "dia") = ((CInt(dia.DayOfWeek) + 6) Mod 7) + 1
        End Function

        ''' <summary>True when the teacher wrote the summary of the lesson (same class, day and start hour; or same shift and day).</summary>
        Private Shared Function TemSumario(r As DataRow, dia As Date, porHoraInicioFim As Boolean) As Boolean
            ' Counts the summaries of the row's class on that calendar day, and teacher 0 matches
            ' any teacher. With porHoraInicioFim the summary's start hour must equal the row's
            ' start hour as text, with null taken as empty. Otherwise it must belong to the same
            ' shift offer, or to any offer when the row has none (0). A count above zero means a
            ' summary exists. Each call runs one query.
            Return PInt("SELECT count(*) FROM professorsumario WHERE fk_turma = @t AND datasumario::date = @d AND (@p = 0 OR fk_professor = @p) " &
                        "AND (CASE WHEN @h THEN coalesce(horainicio, '') = @hi ELSE (fk_ofertaturno = @o OR @o = 0) END)",
                        "t", RI(r, "fk_turma"), "d", dia, "p", RI(r, "fk_professor"), "h", porHoraInicioFim, "hi", RS(r, "horainicio"), "o", RI(r, "fk_ofertaturno")) > 0
        End Function

        ''' <summary>
        ''' The timetable's lessons between two dates that have no summary: Data, DiaSemana, HoraInicio,
        ''' HoraTermo, Turma, Disciplina, Professor (of a class or all, of a teacher or all); soFeitos False also lists those with one.
        ''' </summary>
        Public Function DaSumariosFaltamPeloHorario(idEscola As Integer, anoLectivo As Integer, idTurma As Integer, idProfessor As Integer, dataInicio As Date, dataFim As Date,
                                                    soEmFalta As Boolean, porHoraInicioFim As Boolean) As DataTable
            ' Every output column is text. Each row carries the date as dd-MM-yyyy and the weekday
            ' name in Portuguese.
            Dim dt = NovaTabela("SumariosEmFalta", "Data", "DiaSemana", "HoraInicio", "HoraTermo", "Turma", "Disciplina", "Professor", "Sala")
            ' The timetable is loaded once and tested day by day in memory, so the only per-lesson
            ' query is the summary check.
            Dim aulas = AulasDoHorario(idTurma, idProfessor, idEscola, anoLectivo)
            Dim pt As New Globalization.CultureInfo("pt-PT")
            ' Walks each calendar day from start to end, both inclusive and truncated to the date.
            ' When dataFim is before dataInicio the table comes back empty. Over a
            ' Monday-to-Sunday range each row is tested seven times and matches at most once, on
            ' its own weekday; Sunday matches no row.
            Dim dia = dataInicio.Date
            While dia <= dataFim.Date
                For Each r As DataRow In aulas.Rows
                    If Not ValidaNoDia(r, dia) Then Continue For
                    ' AndAlso skips the summary query when soEmFalta is False, so every lesson
                    ' valid that day is listed, with or without a summary.
                    If soEmFalta AndAlso TemSumario(r, dia, porHoraInicioFim) Then Continue For
                    ' The "dddd" format with the pt-PT culture gives the Portuguese weekday name
                    ' whatever the server's culture is.
                    dt.Rows.Add(dia.ToString("dd-MM-yyyy"), dia.ToString("dddd", pt), RS(r, "horainicio"), RS(r, "horatermo"), RS(r, "turma"), RS(r, "disciplina"), RS(r, "professor"), RS(r, "sala"))
                Next
                dia = dia.AddDays(1)
            End While
            Return dt
        End Function

        ''' <summary>The school's lessons of one day that have no summary (every class of the school year), with the class's curricular year.</summary>
        Public Function DaSumariosFaltamNoDia(idEscola As Integer, anoLectivo As Integer, dia As Date, anoCurricular123 As Boolean, soEmFalta As Boolean, porHoraInicioFim As Boolean) As DataTable
            ' Runs the same report for one day across the school. Class and teacher 0 lift those
            ' filters, and because start equals end the day loop runs exactly once.
            Return DaSumariosFaltamPeloHorario(idEscola, anoLectivo, 0, 0, dia, dia, soEmFalta, porHoraInicioFim)
        End Function

        ''' <summary>
        ''' The week's timetable of the class for each enrolment given: Item1 the lessons by start hour
        ''' (HoraInicio, HoraTermo, Disciplina_Segunda .. Disciplina_Sabado, the subject and, with a
        ''' summary on that date, its lesson number), Item2 the teachers of the subjects (Disciplina, Professor).
        ''' </summary>
        Public Function GetDataTableP077a_SumariosInicioFim(matriculas As List(Of DTOListaAlunosDirectorTurma), idTurma As Integer, dataInicio As Date, dataFim As Date, nomeReduzido As Boolean) As Dictionary(Of Integer, Tuple(Of DataTable, DataTable))
            ' The result is keyed by enrolment id. It stays empty when the class has no timetable
            ' rows, so no enrolment gets an entry.
            Dim res As New Dictionary(Of Integer, Tuple(Of DataTable, DataTable))
            ' Only the class filter applies. Teacher, school and year are passed as 0, so every
            ' timetable row of the class is kept.
            Dim aulas = AulasDoHorario(idTurma, 0, 0, 0)
            If aulas.Rows.Count = 0 Then Return res
            ' The grid and the teachers table are built once, then Copy gives each enrolment its
            ' own DataTable with the same data.
            Dim grelha = GrelhaSemana(aulas, dataInicio, dataFim)
            Dim profs = NovaTabela("Professores", "Disciplina", "Professor")
            ' Groups the rows by subject name in sorted order. For each subject it joins its
            ' distinct non-empty teacher names with "; ", using the short name when nomeReduzido
            ' is set and the short name is not empty. For example, two rows taught by A and one by
            ' B give "A; B".
            For Each g In aulas.Rows.Cast(Of DataRow)().GroupBy(Function(r) RS(r, "disciplina")).OrderBy(Function(g2) g2.Key)
                profs.Rows.Add(g.Key, String.Join("; ", g.Select(Function(r) If(nomeReduzido AndAlso RS(r, "nomereduzido") <> "", RS(r, "nomereduzido"), RS(r, "professor"))).Where(Function(n) n <> "").Distinct()))
            Next
            ' An enrolment is kept only when its id belongs to the class. A null list counts as
            ' empty, and a repeated id overwrites the same key.
            Dim naTurma = PInts("SELECT pk_matricula FROM matricula WHERE fk_turma = @t", "t", idTurma)
            For Each m In If(matriculas, New List(Of DTOListaAlunosDirectorTurma))
                If naTurma.Contains(m.IDMatricula) Then res(m.IDMatricula) = Tuple.Create(grelha.Copy(), profs.Copy())
            Next
            Return res
        End Function

        ''' <summary>The week's grid of a timetable: one row per start hour, one column per day (Disciplina_Segunda .. Disciplina_Sabado).</summary>
        Friend Shared Function GrelhaSemana(aulas As DataTable, dataInicio As Date, dataFim As Date) As DataTable
            ' The grid has HoraInicio, HoraTermo and then Disciplina_, Professor_ and Sala_ for
            ' each of the six days, 20 columns in all.
            Dim cols As New List(Of String) From {"HoraInicio", "HoraTermo"}
            For d = 1 To 6
                cols.Add("Disciplina_" & NomesDias(d)) : cols.Add("Professor_" & NomesDias(d)) : cols.Add("Sala_" & NomesDias(d))
            Next
            Dim dt = NovaTabela("Horario", cols.ToArray())
            ' Tuples compare by value, so identical start/end pairs merge into one grid row. The
            ' same start with a different end gives a separate row. Rows are ordered by start text
            ' only.
            For Each hora In aulas.Rows.Cast(Of DataRow)().Select(Function(r) Tuple.Create(RS(r, "horainicio"), RS(r, "horatermo"))).Distinct().OrderBy(Function(h) h.Item1)
                Dim row = dt.NewRow()
                row("HoraInicio") = hora.Item1 : row("HoraTermo") = hora.Item2
                For d = 1 To 6
                    ' Every day cell starts as an empty string, so a day without a lesson holds ""
                    ' rather than DBNull.
                    row("Disciplina_" & NomesDias(d)) = "" : row("Professor_" & NomesDias(d)) = "" : row("Sala_" & NomesDias(d)) = ""
                Next
                ' The rows are scanned again for each hour slot, so the cost grows with slots
                ' times rows.
                For Each r In aulas.Rows.Cast(Of DataRow)().Where(Function(x) RS(x, "horainicio") = hora.Item1 AndAlso RS(x, "horatermo") = hora.Item2)
                    Dim d = RI(r, "dia")
                    ' A day number outside 1 to 6 has no column and is skipped.
                    If d < 1 OrElse d > 6 Then Continue For
                    ' Day d is dated dataInicio plus d - 1 days, and ValidaNoDia then checks that
                    ' this date's weekday equals d. With dataInicio on a Tuesday, d = 1 falls on
                    ' that Tuesday (weekday 2), the check fails and the cell stays empty. The
                    ' columns therefore fill only when dataInicio is a Monday.
                    Dim data = dataInicio.Date.AddDays(d - 1)
                    ' Days after dataFim stay empty, so a range shorter than a week blanks the
                    ' later columns.
                    If data > dataFim.Date Then Continue For
                    If Not ValidaNoDia(r, data) Then Continue For
                    ' When several rows share the slot and the day, each overwrites the last, so
                    ' the cell shows the last matching row.
                    row("Disciplina_" & NomesDias(d)) = RS(r, "disciplina")
                    row("Professor_" & NomesDias(d)) = RS(r, "professor")
                    row("Sala_" & NomesDias(d)) = RS(r, "sala")
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

    End Class

    Partial Public Class ModuloService

        ''' <summary>
        ''' The modules of a subject of a class: "PKModulo#*#Ordem#*#Numero#*#PKDistribuicaoModulo#*#Tempos#*#Horas"
        ''' (periods of 45 minutes), in the natural order of the modules or by name.
        ''' </summary>
        Public Function GetListaModulosDisciplina(idDisciplina As Integer, idTurma As Integer, ordemNatural As Boolean) As List(Of String)
            ' SqlDisciplinasOferta is narrowed by appending a WHERE clause for the class and
            ' subject. Each module becomes one "#*#"-joined string, where periods = hours × 60 /
            ' 45 rounded. For example, 25 hours gives 1500 / 45 = 33.33, so 33 periods. Natural
            ' order sorts by module number, then distribution order, then code; otherwise it sorts
            ' by order, then name.
            Return PQ("SELECT mo.pk_modulocurricular, coalesce(dm.ordem, 0) AS ordem, coalesce(mo.numero, 0) AS numero, dm.pk_distribuicaomodulo, coalesce(mo.cargahoraria, 0) AS horas " &
                      "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d) x " &
                      "ON x.pk_ofertacurricular = dm.fk_ofertacurricular ORDER BY " & If(ordemNatural, "mo.numero, dm.ordem, mo.codigo", "dm.ordem, mo.designacao"), "t", idTurma, "d", idDisciplina) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "pk_modulocurricular") & "#*#" & RI(r, "ordem") & "#*#" & RI(r, "numero") & "#*#" & RI(r, "pk_distribuicaomodulo") & "#*#" &
                                                CInt(Math.Round(RD(r, "horas") * 60 / 45)) & "#*#" & RD(r, "horas")).ToList()
        End Function

        ''' <summary>
        ''' The schedule of each subject of a class in the school year: teachers, periods planned
        ''' (hours turned into periods of the minutes given), periods given (lesson summaries), periods
        ''' missing, first and last lesson, and the modules.
        ''' </summary>
        Public Function DaCronogramaDisciplinas(idTurma As Integer, idEscola As Integer, anoLectivo As Integer, minutosTempo As Double, inicioAno As String, porHoraInicioFim As Boolean, soComAulas As Boolean) As List(Of DTOCronogramaDisciplina)
            ' CursoService.MinutosDoTempo settles the length of a period, and every conversion
            ' below divides by this value.
            minutosTempo = CursoService.MinutosDoTempo(minutosTempo)
            Dim res As New List(Of DTOCronogramaDisciplina)
            Dim prof As New ProfessorService
            ' Handles each subject of the class, running separate queries for planned hours,
            ' summaries, teachers and modules.
            For Each d In New TurmaService().DaListaDisciplinasTurma(idTurma, 1, False)
                ' Planned hours come from the offer's curricular distribution; a missing value
                ' becomes 0.
                Dim horas = CDbl(If(PS("SELECT dc.cargahoraria FROM ofertacurricular oc JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular WHERE oc.pk_ofertacurricular = @o", "o", d.Pk_OfertaCurricular), 0))
                ' Takes the summaries from every shift of the offer. A null period count becomes 1
                ' and missing hours become empty strings.
                Dim aulas = PQ("SELECT ps.datasumario, coalesce(ps.numerotempos, 1) AS tempos, coalesce(ps.horainicio, '') AS hi, coalesce(ps.horafim, '') AS hf FROM professorsumario ps " &
                               "JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno WHERE ot.fk_ofertacurricular = @o ORDER BY ps.datasumario", "o", d.Pk_OfertaCurricular)
                ' With soComAulas, subjects without any summary are left out of the result.
                If soComAulas AndAlso aulas.Rows.Count = 0 Then Continue For
                Dim dados As Double = 0
                For Each a As DataRow In aulas.Rows
                    ' By hours, each summary adds its duration divided by the period length; for
                    ' example, 10:00 to 11:30 with 45-minute periods adds 90 / 45 = 2. Otherwise
                    ' it adds its stored period count.
                    If porHoraInicioFim Then
                        dados += UtilService.CalculaDiferencaEntreHoras(RS(a, "hi"), RS(a, "hf")).TotalMinutes / minutosTempo
                    Else
                        dados += RI(a, "tempos")
                    End If
                Next
                ' Planned periods = hours × 60 / minutes, to two decimals; for example, 50 hours
                ' with 50-minute periods gives 60. Tempos_Faltam is clamped at 0 when more periods
                ' were given than planned.
                Dim curriculares = Math.Round(horas * 60 / minutosTempo, 2)
                ' The first and last lesson are the earliest and latest summary dates present.
                ' Both stay empty strings when there are none.
                Dim datas = aulas.Rows.Cast(Of DataRow)().Select(Function(a) RDN(a, "datasumario")).Where(Function(x) x.HasValue).Select(Function(x) x.Value).ToList()
                ' Keeps only active teachers, with names deduplicated and shown one per line.
                Dim nomesProf = prof.DaListaProfessoresTurmaDisciplina(d.Pk_OfertaCurricular).Where(Function(p) p.Activo).Select(Function(p) p.Nome_Professor).Distinct()
                Dim modulos = ModulosCronograma(d.Pk_OfertaCurricular, minutosTempo, porHoraInicioFim)
                res.Add(New DTOCronogramaDisciplina With {
                    .FK_Disciplina = d.Pk_Disciplina, .Nome_Disciplina = d.NomeExtenso, .Professores_Turma = String.Join(vbCrLf, nomesProf),
                    .Tempos_Curriculares = curriculares, .Tempos_Dados = Math.Round(dados, 2), .Tempos_Faltam = Math.Round(Math.Max(curriculares - dados, 0), 2),
                    .Data_Inicio = If(datas.Count > 0, datas.Min().ToString("dd-MM-yyyy"), ""), .Data_Fim = If(datas.Count > 0, datas.Max().ToString("dd-MM-yyyy"), ""),
                    .Lista_Modulos = modulos})
            Next
            Return res
        End Function

        ''' <summary>
        ''' The modules of a subject offer for its schedule: periods planned, given (summaries of the
        ''' module) and missing, first and last lesson; with time still missing after the module's planned
        ''' end date (distribuicaomodulo.datafim) when that date has passed.
        ''' </summary>
        Private Function ModulosCronograma(idOfertaCurricular As Integer, minutosTempo As Double, porHoraInicioFim As Boolean) As List(Of DTOCronogramaModulo)
            Dim res As New List(Of DTOCronogramaModulo)
            ' The LEFT JOIN keeps modules without summaries, whose min/max dates are null and
            ' whose sums are 0. A summary with an empty hour yields a null time difference and so
            ' drops out of the minutes sum.
            For Each r As DataRow In PQ("SELECT dm.pk_distribuicaomodulo, coalesce(dm.ordem, 0) AS ordem, coalesce(mo.numero, 0) AS numero, coalesce(mo.codigo, '') AS codigo, coalesce(mo.designacao, '') AS designacao, " &
                                       "coalesce(mo.cargahoraria, 0) AS horas, dm.datafim, min(ps.datasumario) AS inicio, max(ps.datasumario) AS fim, coalesce(sum(coalesce(ps.numerotempos, 1)), 0) AS tempos, " &
                                       "coalesce(sum(extract(epoch FROM (nullif(ps.horafim, '')::time - nullif(ps.horainicio, '')::time)) / 60.0), 0) AS minutos " &
                                       "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular LEFT JOIN professorsumario ps ON ps.fk_distribuicaomodulo = dm.pk_distribuicaomodulo " &
                                       "WHERE dm.fk_ofertacurricular = @o GROUP BY dm.pk_distribuicaomodulo, dm.ordem, mo.numero, mo.codigo, mo.designacao, mo.cargahoraria, dm.datafim ORDER BY mo.numero, dm.ordem",
                                       "o", idOfertaCurricular).Rows
                ' Module periods are rounded to whole numbers, unlike the subject totals kept to
                ' two decimals; for example, 25 hours at 45 minutes gives 33.
                Dim curriculares = CInt(Math.Round(RD(r, "horas") * 60 / minutosTempo))
                ' By hours, the module's summed minutes are divided by the period length and
                ' rounded; otherwise the summed period counts are used.
                Dim dados = If(porHoraInicioFim, CInt(Math.Round(RD(r, "minutos") / minutosTempo)), RI(r, "tempos"))
                Dim faltam = Math.Max(curriculares - dados, 0)
                Dim fimPrevisto = RDN(r, "datafim")
                Dim i = RDN(r, "inicio"), f = RDN(r, "fim")
                ' The number shown is the module number when positive, else the distribution
                ' order. Trimming spaces and dashes removes the dangling " - " when the code or
                ' the name is empty. A completion date is given only when nothing is missing. The
                ' after-end flag needs missing periods and a planned end before today.
                res.Add(New DTOCronogramaModulo With {.Numero_Ordem = If(RI(r, "numero") > 0, RI(r, "numero"), RI(r, "ordem")),
                    .Nome_Modulo = (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), .Tempos_Curriculares = curriculares, .Tempos_Leccionados = dados, .Tempos_Faltam = faltam,
                    .Data_Inicio = If(i.HasValue, i.Value.ToString("dd-MM-yyyy"), ""), .Data_Conclusao = If(faltam = 0 AndAlso f.HasValue, f.Value.ToString("dd-MM-yyyy"), ""),
                    ._TemMaisTemposAposDataFim = faltam > 0 AndAlso fimPrevisto.HasValue AndAlso fimPrevisto.Value.Date < Date.Today, ._QuantosTemposFaltamAposDataFim = faltam})
            Next
            Return res
        End Function

    End Class

    Partial Public Class ProfessorWebServise

        Private Shared Function SumariosOferta(dataInicio As Date, dataFim As Date, ofertasTurno As List(Of Integer), idDisciplina As Integer, idTurma As Integer, idProfessor As Integer) As DataTable
            ' todas is True when no shift filter is given (null, empty or only zeros), and the
            ' ANY(@o) condition is then bypassed. Dates are compared by calendar day, both ends
            ' inclusive.
            Dim todas = ofertasTurno Is Nothing OrElse ofertasTurno.Count = 0 OrElse ofertasTurno.All(Function(x) x = 0)
            Return PQ("SELECT ps.pk_professorsumario, ps.datasumario, coalesce(ps.numerolicao, 0) AS licao, coalesce(mo.codigo, mo.numero::text, '') AS modulo, coalesce(ps.numerotempos, 1) AS tempos, " &
                      "coalesce(ps.horainicio, '') AS horainicio, coalesce(ps.horafim, '') AS horafim, ps.fk_tempolectivo FROM professorsumario ps " &
                      "JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno JOIN (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d) x ON x.pk_ofertacurricular = ot.fk_ofertacurricular " &
                      "LEFT JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = ps.fk_distribuicaomodulo LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                      "WHERE ps.datasumario::date BETWEEN @i AND @f AND (@todas OR ps.fk_ofertaturno = ANY(@o)) AND (@p = 0 OR ps.fk_professor = @p) ORDER BY ps.datasumario, ps.horainicio, ps.numerolicao",
                      "t", idTurma, "d", idDisciplina, "i", dataInicio.Date, "f", dataFim.Date, "todas", todas, "o", PArr(ofertasTurno), "p", idProfessor)
        End Function

        ''' <summary>
        ''' The lesson summaries of a subject of a class between two dates (of the shifts given, all
        ''' when none or 0; of a teacher, all when 0): Datas "dd-MM#lesson number#module".
        ''' </summary>
        Public Function DaListaSumariosWebComNumeroEModulo(dataInicio As Date, dataFim As Date, ofertasTurno As List(Of Integer), idDisciplina As Integer, idTurma As Integer, idProfessor As Integer, ordemNatural As Boolean) As List(Of DTOSumariosAnteriores)
            ' Builds Datas as day-month, lesson number (0 when null) and module code, number or
            ' empty; for example, 5 March, lesson 12, module M3 gives "05-03#12#M3".
            Return SumariosOferta(dataInicio, dataFim, ofertasTurno, idDisciplina, idTurma, idProfessor).Rows.Cast(Of DataRow)().Select(Function(r)
                Dim d = RDN(r, "datasumario")
                Return New DTOSumariosAnteriores With {.PK_Sumario = RI(r, "pk_professorsumario"), .Data = d,
                    .Datas = If(d.HasValue, d.Value.ToString("dd-MM"), "") & "#" & RI(r, "licao") & "#" & RS(r, "modulo")}
            End Function).ToList()
        End Function

        ''' <summary>The class's lesson summaries between two dates: Datas "dd-MM#lesson number#module", with the lesson's period and hours.</summary>
        Public Function DaListaSumariosWebComTempoLetivo(dataInicio As Date, dataFim As Date, idTurma As Integer) As List(Of DTOSumariosAnteriores)
            ' Covers the whole class, with no subject, shift or teacher filter. It also fills the
            ' period, hours and shift of each summary, sorted by date and start hour.
            Return PQ("SELECT ps.pk_professorsumario, ps.datasumario, coalesce(ps.numerolicao, 0) AS licao, coalesce(mo.codigo, mo.numero::text, '') AS modulo, ps.fk_tempolectivo, " &
                      "coalesce(ps.horainicio, '') AS horainicio, coalesce(ps.horafim, '') AS horafim, ps.fk_ofertaturno FROM professorsumario ps " &
                      "LEFT JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = ps.fk_distribuicaomodulo LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                      "WHERE ps.fk_turma = @t AND ps.datasumario::date BETWEEN @i AND @f ORDER BY ps.datasumario, ps.horainicio", "t", idTurma, "i", dataInicio.Date, "f", dataFim.Date) _
                .Rows.Cast(Of DataRow)().Select(Function(r)
                    Dim d = RDN(r, "datasumario")
                    Return New DTOSumariosAnteriores With {.PK_Sumario = RI(r, "pk_professorsumario"), .Data = d, .FK_TempoLectivo = RI(r, "fk_tempolectivo"),
                        .HoraInicio = RS(r, "horainicio"), .HoraTermo = RS(r, "horafim"), .FK_OfertaTurno = RI(r, "fk_ofertaturno"),
                        .Datas = If(d.HasValue, d.Value.ToString("dd-MM"), "") & "#" & RI(r, "licao") & "#" & RS(r, "modulo")}
                End Function).ToList()
        End Function

    End Class

    Partial Public Class AnoLectivoService

        Private Shared Function PeriodosAno(ano As Integer) As DataRow
            ' Picks the first anolectivo row for the year by key, or Nothing when the year is
            ' missing.
            Dim dt = PQ("SELECT p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", ano)
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        ''' <summary>The start and end of the three terms of a school year: start 1, end 1, start 2, end 2, start 3, end 3 (the empty date, Date.MinValue, when unset).</summary>
        Public Function GetDatasPeriodos(ano As Integer) As List(Of Date)
            Dim r = PeriodosAno(ano)
            Dim res As New List(Of Date)
            For Each c In {"p1datainicio", "p1datafim", "p2datainicio", "p2datafim", "p3datainicio", "p3datafim"}
                ' The list always has six entries. Each is Date.MinValue when the year row is
                ' missing or that date is null.
                res.Add(If(r Is Nothing, Date.MinValue, RDN(r, c).GetValueOrDefault()))
            Next
            Return res
        End Function

        ''' <summary>
        ''' The lesson periods of the school year (anolectivotempolectivo), by number; a class with
        ''' periods of its own (anolectivotempolectivoturma) gets those. origem names the caller (unused).
        ''' </summary>
        Public Function DaListaTemposLectivos(idAnoLectivo As Integer, idTurma As Integer, origem As String) As List(Of DTOTemposLectivos)
            ' The class's own periods take precedence, and the school year's periods are read only
            ' when the class has none.
            Dim dt = PQ("SELECT pk_anolectivotempolectivoturma AS pk, tempo, horainicio, horatermo FROM anolectivotempolectivoturma WHERE fk_turma = @t ORDER BY tempo, horainicio", "t", idTurma)
            If dt.Rows.Count = 0 Then dt = PQ("SELECT pk_anolectivotempolectivo AS pk, tempo, horainicio, horatermo FROM anolectivotempolectivo WHERE fk_anolectivo = @a ORDER BY tempo, horainicio", "a", idAnoLectivo)
            ' Val reads the leading number of the tempo text, so non-numeric text gives 0. CInt
            ' then rounds the Double.
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New DTOTemposLectivos(RI(r, "pk"), CInt(Val(RS(r, "tempo"))), idAnoLectivo, RS(r, "horainicio"), RS(r, "horatermo"))).ToList()
        End Function

        ''' <summary>The first day and the last day of the terms given (1 to 3) of a school year; empty when unset.</summary>
        Public Function DaDataMinimaMaximaPeriodos(periodos As List(Of Integer), ano As Integer) As List(Of Date)
            Dim r = PeriodosAno(ano)
            Dim res As New List(Of Date)
            If r Is Nothing Then Return res
            ' Column names are built from the term numbers, so term 2 reads p2datainicio and
            ' p2datafim. Terms without dates are skipped.
            Dim inicios = periodos.Select(Function(p) RDN(r, "p" & p & "datainicio")).Where(Function(x) x.HasValue).Select(Function(x) x.Value).ToList()
            Dim fins = periodos.Select(Function(p) RDN(r, "p" & p & "datafim")).Where(Function(x) x.HasValue).Select(Function(x) x.Value).ToList()
            ' The list holds zero, one or two dates. When only end dates exist, the single entry
            ' is the latest end, so its position does not tell whether it is a start or an end.
            If inicios.Count > 0 Then res.Add(inicios.Min())
            If fins.Count > 0 Then res.Add(fins.Max())
            Return res
        End Function

    End Class

    Partial Public Class HabilitacaoService

        ''' <summary>The final project (PAP) grade of the student in the course of the class (0 when none).</summary>
        Public Function DaNotaPAPAlunoTurma(idAluno As Integer, idTurma As Integer) As Double
            ' Searches the class and the classes DaLista3TurmasCurso returns. The most recent
            ' non-empty grade wins, undated grades come last, and TurmaService.NotaNumero turns
            ' the text into a number.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0)
            turmas.Add(idTurma)
            Return TurmaService.NotaNumero(PStr("SELECT nota FROM matriculaalunopap WHERE fk_aluno = @a AND fk_turma = ANY(@t) AND coalesce(nota, '') <> '' ORDER BY datanota DESC NULLS LAST LIMIT 1",
                                                "a", idAluno, "t", PArr(turmas)))
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>The schedule of a subject of a class: periods planned, given and missing, first and last lesson.</summary>
    Partial Public Class DTOCronogramaDisciplina
        Public Property FK_Disciplina As Integer
        Public Property Nome_Disciplina As String = ""
        Public Property Professores_Turma As String = ""
        ''' <summary>
        ''' The subject totals are Double because hour-based counts are fractional, rounded to two
        ''' decimals.
        ''' </summary>
        Public Property Tempos_Curriculares As Double
        Public Property Tempos_Dados As Double
        Public Property Tempos_Faltam As Double
        ''' <summary>
        ''' The dates are dd-MM-yyyy text, left empty when the subject has no summary.
        ''' </summary>
        Public Property Data_Inicio As String = ""
        Public Property Data_Fim As String = ""
        ''' <summary>
        ''' Starts as an empty list, so a subject without modules never carries Nothing.
        ''' </summary>
        Public Property Lista_Modulos As New List(Of DTOCronogramaModulo)
    End Class

    ''' <summary>A lesson summary: Datas is "dd-MM#lesson number#module".</summary>
    Partial Public Class DTOSumariosAnteriores
        Public Property PK_Sumario As Integer
        Public Property Data As Date?
        Public Property Datas As String = ""
        ''' <summary>
        ''' Only DaListaSumariosWebComTempoLetivo fills the period, shift and hours; the other
        ''' builder leaves them 0 or empty.
        ''' </summary>
        Public Property FK_TempoLectivo As Integer
        Public Property FK_OfertaTurno As Integer
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""
    End Class

    ''' <summary>A lesson period of a day: its number and hours.</summary>
    Partial Public Class DTOTemposLectivos
        Public Property PK_TempoLectivo As Integer
        Public Property Tempo As Integer
        Public Property FK_AnoLectivo As Integer
        Public Property HoraInicio As String = ""
        Public Property HoraTermo As String = ""

        Public Sub New()
        End Sub

        ''' <summary>
        ''' DaListaTemposLectivos fills each period through this constructor, taking the school year
        ''' id from its caller rather than from the row.
        ''' </summary>
        Public Sub New(pk As Integer, tempo As Integer, fkAnoLectivo As Integer, horaInicio As String, horaTermo As String)
            PK_TempoLectivo = pk
            Me.Tempo = tempo
            FK_AnoLectivo = fkAnoLectivo
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
        End Sub
    End Class

End Namespace
