Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The absences of the students of a class in the school year, for the subsidy (QREN) map:
        ''' NumOrdem, Processo, Nome, Faltas, FaltasRecuperadas, TotalFaltas (less the recovered ones when
        ''' asked), Limite, Excede ("X" above the limit); in periods, or hours by start and end hour.
        ''' </summary>
        Public Function ImprimirMapa053(idTurma As Integer, limite As Double, inicio As Date, fim As Date, valorTempo As Double, comFaltasRecuperadas As Boolean, porHoraInicioFim As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa053", "NumOrdem:Int32", "Processo:Int32", "Nome", "Faltas:Double", "FaltasRecuperadas:Double", "TotalFaltas:Double", "Limite:Double", "Excede")
            ' Absences of the class between the two dates, in periods or hours as porHoraInicioFim
            ' selects, fetched once and filtered per student.
            Dim faltas = FaltasAlunos({idTurma}, inicio, fim, porHoraInicioFim)
            For Each a As DataRow In AlunosOrdenados(idTurma, False, False).Rows
                Dim id = RI(a, "fk_aluno")
                Dim mine = faltas.Rows.Cast(Of DataRow)().Where(Function(f) RI(f, "fk_aluno") = id).ToList()
                ' Faltas sums the fi column and FaltasRecuperadas the recuperadas column, each
                ' rounded to two decimals.
                Dim ft = Math.Round(mine.Sum(Function(f) RD(f, "fi")), 2), rec = Math.Round(mine.Sum(Function(f) RD(f, "recuperadas")), 2)
                ' The recovered absences are subtracted only when comFaltasRecuperadas is set.
                Dim total = If(comFaltasRecuperadas, ft - rec, ft)
                ' "X" marks only totals strictly above the limit, so a total of 10 against a limit
                ' of 10 is left unmarked.
                dt.Rows.Add(RI(a, "numeroordemturma"), RI(a, "numeroprocesso"), RS(a, "nome"), ft, rec, total, limite, If(total > limite, "X", ""))
            Next
            Return dt
        End Function

        ''' <summary>The monitors of the companies with students in placement (of one company, all when 0): Empresa, Monitor, Aluno, Processo, Turma, DataInicio, DataFim.</summary>
        Public Function ImprimirMapa054(idEmpresa As Integer, paraExcel As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa054", "Empresa", "Monitor", "Aluno", "Processo:Int32", "Turma", "DataInicio", "DataFim")
            Dim ts As New TurmaService
            ' idEmpresa 0 matches every company. There is one row per placement record, sorted by
            ' company, monitor and student.
            For Each r As DataRow In PQ("SELECT coalesce(e.nome, '') AS empresa, coalesce(s.monitor, '') AS monitor, coalesce(i.nome, '') AS aluno, coalesce(i.numeroprocesso, 0) AS processo, f.fk_turma, s.datainicio, s.datafim " &
                                       "FROM alunofctestagio s JOIN matriculaalunofct f ON f.pk_matriculaalunofct = s.fk_matriculaalunofct LEFT JOIN empresa e ON e.pk_empresa = s.fk_empresa " &
                                       "LEFT JOIN identaluno i ON i.pk_identaluno = f.fk_aluno WHERE (@e = 0 OR s.fk_empresa = @e) ORDER BY e.nome, s.monitor, i.nome", "e", idEmpresa).Rows
                Dim di = RDN(r, "datainicio"), df = RDN(r, "datafim")
                dt.Rows.Add(RS(r, "empresa"), RS(r, "monitor"), RS(r, "aluno"), RI(r, "processo"), ts.DaNomeDaTurma(RI(r, "fk_turma"), False),
                            If(di.HasValue, di.Value.ToString("dd-MM-yyyy"), ""), If(df.HasValue, df.Value.ToString("dd-MM-yyyy"), ""))
            Next
            Return dt
        End Function

        ''' <summary>The students of a class in placement with its dates: Numero, Nome, Empresa, Orientador, Monitor, DataInicio, DataFim.</summary>
        Public Function ImprimirMapa055b(idTurma As Integer, porProcesso As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa055b", "Numero:Int32", "Nome", "Empresa", "Orientador", "Monitor", "DataInicio", "DataFim")
            ' ORDER BY refers to columns by position, so it sorts by process number (1) or class
            ' number (2), then name (3), then placement start. The Numero column below follows the
            ' same choice.
            For Each r As DataRow In PQ("SELECT coalesce(i.numeroprocesso, 0) AS processo, coalesce(m.numeroordemturma, 0) AS numordem, coalesce(i.nome, '') AS nome, coalesce(e.nome, '') AS empresa, " &
                                       "coalesce(p.nome, '') AS orientador, coalesce(s.monitor, '') AS monitor, s.datainicio, s.datafim FROM matriculaalunofct f " &
                                       "JOIN alunofctestagio s ON s.fk_matriculaalunofct = f.pk_matriculaalunofct LEFT JOIN empresa e ON e.pk_empresa = s.fk_empresa " &
                                       "LEFT JOIN professor p ON p.pk_professor = s.fk_professororientador LEFT JOIN identaluno i ON i.pk_identaluno = f.fk_aluno " &
                                       "LEFT JOIN matricula m ON m.fk_aluno = f.fk_aluno AND m.fk_turma = f.fk_turma WHERE f.fk_turma = @t ORDER BY " & If(porProcesso, "1", "2") & ", 3, s.datainicio", "t", idTurma).Rows
                Dim di = RDN(r, "datainicio"), df = RDN(r, "datafim")
                dt.Rows.Add(If(porProcesso, RI(r, "processo"), RI(r, "numordem")), RS(r, "nome"), RS(r, "empresa"), RS(r, "orientador"), RS(r, "monitor"),
                            If(di.HasValue, di.Value.ToString("dd-MM-yyyy"), ""), If(df.HasValue, df.Value.ToString("dd-MM-yyyy"), ""))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The final grades of the students of a class over the course's three years: Numero, Nome,
        ''' Disciplina1..20 (subject abbreviations), Nota1..20 (final grade of each subject), FCT, PAP, MediaCurso.
        ''' </summary>
        Public Function ImprimirMapa062(idTurma As Integer, idEscola As Integer, alfabetica As Boolean, mediaDecLei139 As Boolean, codigoMISI As String, porProcesso As Boolean) As DataTable
            Dim cols As New List(Of String) From {"Numero:Int32", "Nome"}
            ' Room for 20 subjects, each a heading column and a grade column.
            For n = 1 To 20
                cols.Add("Disciplina" & n) : cols.Add("Nota" & n)
            Next
            cols.AddRange({"FCT", "PAP", "MediaCurso"})
            Dim dt = NovaTabela("Mapa062", cols.ToArray())
            ' As in ImprimirMapa078, the course's classes plus this one, so the final grades cover
            ' the whole course.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola).Where(Function(t) t > 0).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            ' Grade rows for every student of those classes, filtered by fk_aluno for each student
            ' below.
            Dim notas = NotasModulos(turmas, 0, True)
            ' One representative row per subject, sorted by ordem and then name; only the first 20
            ' get columns, and any further subjects are left out.
            Dim disciplinas = notas.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina")).Select(Function(g) g.First()).OrderBy(Function(r) RI(r, "ordem")).ThenBy(Function(r) RS(r, "nomeextenso")).Take(20).ToList()
            Dim fct = New TurmaWebService().DaListaAlunosParaAvaliacaoFCT(idTurma, 1, Nothing, False)
            Dim hab As New HabilitacaoService
            For Each a As DataRow In AlunosOrdenados(idTurma, alfabetica, porProcesso).Rows
                Dim row = dt.NewRow()
                Dim idA = RI(a, "fk_aluno")
                row("Numero") = NumeroDoAluno(a, porProcesso) : row("Nome") = RS(a, "nome")
                Dim finais As New List(Of Double)
                For n = 1 To disciplinas.Count
                    Dim idD = RI(disciplinas(n - 1), "pk_disciplina")
                    ' The heading uses the abbreviation when present, otherwise the full name.
                    row("Disciplina" & n) = If(RS(disciplinas(n - 1), "sigla") <> "", RS(disciplinas(n - 1), "sigla"), RS(disciplinas(n - 1), "nomeextenso"))
                    Dim nf = NotaFinalDisciplina(notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "fk_aluno") = idA AndAlso RI(r, "pk_disciplina") = idD))
                    row("Nota" & n) = nf
                    ' A subject without a final grade is left out of the mean, and does not count
                    ' as 0.
                    If nf <> "" Then finais.Add(CDbl(nf))
                Next
                Dim f = fct.FirstOrDefault(Function(x) x.FK_Aluno = idA)
                ' FCT is the mean of the year grades above 0, and 0 when the student has no FCT
                ' record or none of the grades are above 0.
                Dim notaFct = If(f Is Nothing, 0, {f.Nota_1Ano, f.Nota_2Ano, f.Nota_3Ano}.Where(Function(x) x > 0).DefaultIfEmpty(0).Average())
                Dim pap = hab.DaNotaPAPAlunoTurma(idA, idTurma)
                ' FCT is printed as a whole number rounded away from zero, so 14.5 gives 15; a
                ' value of 0 prints empty.
                row("FCT") = If(notaFct > 0, CStr(Math.Round(notaFct, MidpointRounding.AwayFromZero)), "")
                row("PAP") = If(pap > 0, CStr(pap), "")
                ' The unrounded FCT mean and the PAP grade go into the course mean.
                Dim media = MediaCurso(finais, notaFct, pap, mediaDecLei139)
                row("MediaCurso") = If(media > 0, media.ToString("0.0"), "")
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The final mark of a course: (2 × mean of the subjects' final grades + 0.3 × FCT + 0.7 × PAP) / 3
        ''' (Portaria 74-A/2013); under Decreto-Lei 139/2012 the mean of the subjects alone. One decimal.
        ''' </summary>
        Friend Shared Function MediaCurso(finais As List(Of Double), fct As Double, pap As Double, decLei139 As Boolean) As Double
            ' A student with no subject grades gets 0, which the caller prints as empty.
            If finais.Count = 0 Then Return 0
            Dim md = finais.Average()
            ' Under Decreto-Lei 139/2012, or with neither FCT nor PAP, the mark is the plain mean
            ' of the subjects.
            If decLei139 OrElse (fct = 0 AndAlso pap = 0) Then Return Math.Round(md, 1, MidpointRounding.AwayFromZero)
            ' For example, a mean of 14, FCT 15 and PAP 16 give (28 + 4.5 + 11.2) / 3 = 14.57,
            ' shown as 14.6; midpoints round away from zero.
            Return Math.Round((2 * md + 0.3 * fct + 0.7 * pap) / 3, 1, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>The attendance register's students of a subject's shift (all shifts when 0): NumOrdem, NumProcesso, NumMatricula, Nome, Presenca1..12 (empty).</summary>
        Public Function ImprimirMapa065(idTurma As Integer, idProfessor As Integer, idDisciplina As Integer, idOfertaTurno As Integer, alfabetica As Boolean) As DataTable
            Dim cols As New List(Of String) From {"NumOrdem:Int32", "NumProcesso:Int32", "NumMatricula:Int32", "Nome"}
            For n = 1 To 12 : cols.Add("Presenca" & n) : Next
            Dim dt = NovaTabela("Mapa065", cols.ToArray())
            For Each r As DataRow In AlunosDoTurno(idTurma, idDisciplina, idOfertaTurno, alfabetica).Rows
                Dim row = dt.NewRow()
                ' NumMatricula is always 0, and the twelve presence cells are left blank for
                ' filling in by hand.
                row("NumOrdem") = RI(r, "numeroordemturma") : row("NumProcesso") = RI(r, "numeroprocesso") : row("NumMatricula") = 0 : row("Nome") = RS(r, "nome")
                For n = 1 To 12 : row("Presenca" & n) = "" : Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>The students of a class enrolled in a subject's shift (in any of its shifts when 0).</summary>
        Private Function AlunosDoTurno(idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer, alfabetica As Boolean) As DataTable
            ' A student is included when some enrolment line of theirs reaches the subject through
            ' shift, curricular offer, distribution and matrix; @o = 0 accepts any of the
            ' subject's shifts.
            Return PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t AND EXISTS (SELECT 1 FROM linhamatricula lm JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                      "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                      "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE lm.fk_matricula = m.pk_matricula AND mc.fk_disciplina = @d AND (@o = 0 OR lm.fk_ofertaturno = @o)) " &
                      "ORDER BY " & If(alfabetica, "i.nome", "m.numeroordemturma, i.nome"), "t", idTurma, "d", idDisciplina, "o", idOfertaTurno)
        End Function

        ''' <summary>
        ''' The attendance register of up to twelve lessons ("dd-MM#lesson#module" each) of a subject:
        ''' per student NumOrdem, NumProcesso, NumMatricula (0, for the totals), Nome, Presenca1..12
        ''' ("P" present, "F" absent, "" no such lesson).
        ''' </summary>
        Public Function ImprimirMapa066A(idTurma As Integer, idProfessor As Integer, idDisciplina As Integer, idOfertaTurno As Integer, ofertasTurno As List(Of Integer), dataInicio As Date, dataFim As Date,
                                         aulas As List(Of String), todosTurnos As Boolean, alfabetica As Boolean) As DataTable
            ' The student list is the blank register; when all shifts are asked for, the shift
            ' filter is 0.
            Dim dt = ImprimirMapa065(idTurma, idProfessor, idDisciplina, If(todosTurnos, 0, idOfertaTurno), alfabetica)
            ' The shifts searched for lessons are all of the subject's shifts when asked for or
            ' when none are given, otherwise the given ones above 0.
            Dim ofertas = If(todosTurnos OrElse ofertasTurno Is Nothing OrElse ofertasTurno.Count = 0, New TurmaServiceApoio().OfertasDaDisciplina(idTurma, idDisciplina), ofertasTurno.Where(Function(x) x > 0).ToList())
            Dim sumarios As New List(Of Integer)
            ' Only the first twelve lessons are read, matching Presenca1..12.
            For Each a In If(aulas, New List(Of String)).Take(12)
                Dim p = a.Split("#"c)
                ' p(0) is "dd-MM" and p(1) the lesson number; any later part of the entry is not
                ' used.
                Dim d = DiaDoIntervalo(p(0), dataInicio, dataFim)
                Dim licao = If(p.Length > 1, CInt(Val(p(1))), 0)
                ' The lowest-numbered summary of that day in those shifts is chosen, and lesson 0
                ' matches any lesson number; a day outside the range gives -1.
                sumarios.Add(If(d.HasValue, PInt("SELECT pk_professorsumario FROM professorsumario WHERE datasumario::date = @d AND fk_ofertaturno = ANY(@o) AND (@l = 0 OR coalesce(numerolicao, 0) = @l) ORDER BY 1 LIMIT 1",
                                                 "d", d.Value, "o", PArr(ofertas), "l", licao), -1))
            Next
            ' One row per student and summary with any absence, however many periods were missed.
            Dim faltas = PQ("SELECT DISTINCT m.fk_aluno, tf.fk_professorsumario FROM tempotipofalta tf JOIN linhamatriculafalta f ON f.pk_linhamatriculafalta = tf.fk_linhamatriculafalta " &
                            "JOIN linhamatricula lm ON lm.pk_linhamatricula = f.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula WHERE tf.fk_professorsumario = ANY(@s)", "s", PArr(sumarios))
            ' The map is keyed by process number because the register rows do not carry the
            ' student id; ToDictionary throws if two students share a number.
            Dim ids = PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t", "t", idTurma).Rows.Cast(Of DataRow)().ToDictionary(Function(r) RI(r, "numeroprocesso"), Function(r) RI(r, "fk_aluno"))
            For Each row As DataRow In dt.Rows
                ' A process number not found in the map leaves id 0, which matches no absence, so
                ' every lesson reads "P".
                Dim idA = If(ids.ContainsKey(CInt(row("NumProcesso"))), ids(CInt(row("NumProcesso"))), 0)
                For n = 1 To sumarios.Count
                    Dim s = sumarios(n - 1)
                    ' A lesson that was not found stays blank, and so do the columns after the
                    ' last lesson given.
                    If s <= 0 Then
                        row("Presenca" & n) = ""
                    Else
                        row("Presenca" & n) = If(faltas.Rows.Cast(Of DataRow)().Any(Function(f) RI(f, "fk_aluno") = idA AndAlso RI(f, "fk_professorsumario") = s), "F", "P")
                    End If
                Next
            Next
            Return dt
        End Function

        ''' <summary>The day "dd-MM" that falls between two dates.</summary>
        Friend Shared Function DiaDoIntervalo(diaMes As String, dataInicio As Date, dataFim As Date) As Date?
            ' Dashes and slashes both separate day and month, so "15-03" and "15/03" read the
            ' same.
            Dim p = If(diaMes, "").Split("-"c, "/"c)
            If p.Length < 2 Then Return Nothing
            Dim dia = CInt(Val(p(0))), mes = CInt(Val(p(1)))
            ' Each year of the range is tried in turn; Max makes the loop run at least once when
            ' the end date falls in an earlier year.
            For ano = dataInicio.Year To Math.Max(dataFim.Year, dataInicio.Year)
                ' A month or day that does not exist in the year being tried returns Nothing at
                ' once.
                If mes < 1 OrElse mes > 12 OrElse dia < 1 OrElse dia > Date.DaysInMonth(ano, mes) Then Return Nothing
                Dim d = New Date(ano, mes, dia)
                ' The first match wins: with a range from September 2023 to August 2024, "15-03"
                ' skips 15 March 2023 and returns 15 March 2024.
                If d >= dataInicio.Date AndAlso d <= dataFim.Date Then Return d
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The absences of the students of a class per subject between two dates (in the classes of
        ''' the course given): NumOrdemTurma, Processo, Nome, then FJ_n, FI_n, FT_n (justified,
        ''' unjustified, total) for subjects 1 to 30 of the list ("id#name#offer" entries; "0##0" empty).
        ''' </summary>
        Public Function ImprimirMapa071(idEscola As Integer, disciplinas As List(Of String), idTurma As Integer, dataDe As String, dataAte As String, turmasCurso As List(Of Integer), porHoraInicioFim As Boolean) As DataTable
            Return MapaFaltas(disciplinas, idTurma, DataDeTexto(dataDe), DataDeTexto(dataAte), turmasCurso, porHoraInicioFim)
        End Function

        ''' <summary>As ImprimirMapa071, for the corrective measures' map (the earlier classes of the course count too).</summary>
        Public Function ImprimirMapa071b(idEscola As Integer, disciplinas As List(Of String), idTurma As Integer, dataDe As Date, dataAte As Date, turmasAnteriores As List(Of Integer), porHoraInicioFim As Boolean, soInjustificadas As Boolean) As DataTable
            ' Same map as ImprimirMapa071, with the earlier classes as the extra classes.
            Dim dt = MapaFaltas(disciplinas, idTurma, dataDe, dataAte, turmasAnteriores, porHoraInicioFim)
            ' Only unjustified absences are kept: each total is replaced by the unjustified count
            ' and the justified count is zeroed, for all 30 subjects.
            If soInjustificadas Then
                For Each r As DataRow In dt.Rows
                    For n = 1 To 30
                        r("FT_" & n) = r("FI_" & n)
                        r("FJ_" & n) = 0
                    Next
                Next
            End If
            Return dt
        End Function

        Private Function MapaFaltas(disciplinas As List(Of String), idTurma As Integer, dataDe As Date?, dataAte As Date?, turmas As List(Of Integer), porHoras As Boolean) As DataTable
            ' Hours need decimal columns, while periods are whole numbers.
            Dim tipo = If(porHoras, "Double", "Int32")
            Dim cols As New List(Of String) From {"NumOrdemTurma:Int32", "Processo:Int32", "Nome"}
            For n = 1 To 30
                cols.Add("FJ_" & n & ":" & tipo) : cols.Add("FI_" & n & ":" & tipo) : cols.Add("FT_" & n & ":" & tipo)
            Next
            Dim dt = NovaTabela("MapaFaltas", cols.ToArray())
            ' The extra classes, with ids of 0 or less dropped, plus the printed class, so
            ' absences in earlier classes count for the same student.
            Dim todas = If(turmas, New List(Of Integer)).Where(Function(t) t > 0).ToList()
            If Not todas.Contains(idTurma) Then todas.Add(idTurma)
            Dim faltas = FaltasAlunos(todas, dataDe, dataAte, porHoras)
            ' Only the id before the first "#" is read, so an empty "0##0" entry gives 0.
            Dim ids = If(disciplinas, New List(Of String)).Select(Function(s) CInt(Val(s.Split("#"c)(0)))).ToList()
            For Each a As DataRow In AlunosOrdenados(idTurma, False, False).Rows
                Dim row = dt.NewRow()
                row("NumOrdemTurma") = RI(a, "numeroordemturma") : row("Processo") = RI(a, "numeroprocesso") : row("Nome") = RS(a, "nome")
                Dim idA = RI(a, "fk_aluno")
                For n = 1 To 30
                    ' Positions beyond the list, and ids of 0, match no absences and print zeros.
                    Dim idD = If(n <= ids.Count, ids(n - 1), 0)
                    Dim f = faltas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA AndAlso RI(x, "pk_disciplina") = idD AndAlso idD > 0).ToList()
                    Dim fj = f.Sum(Function(x) RD(x, "fj")), fi = f.Sum(Function(x) RD(x, "fi")), ft = f.Sum(Function(x) RD(x, "ft"))
                    If porHoras Then
                        row("FJ_" & n) = Math.Round(fj, 2) : row("FI_" & n) = Math.Round(fi, 2) : row("FT_" & n) = Math.Round(ft, 2)
                    Else
                        ' CInt rounds half to even, which only matters if a period count is
                        ' fractional.
                        row("FJ_" & n) = CInt(fj) : row("FI_" & n) = CInt(fi) : row("FT_" & n) = CInt(ft)
                    End If
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours attended by the students of a class in the school year, per subject: NumOrdemTurma,
        ''' Processo, Aluno, Disciplina, HorasPrevistas, HorasFaltas, HorasRecuperadas, HorasFrequentadas,
        ''' Percentagem (periods turned into hours with the lesson length given, or that of the class's school year
        ''' among the lengths by year, unless by start and end hour).
        ''' </summary>
        Public Function ImprimirMapa026(idTurma As Integer, valorTempo As Object, comRecuperacao As Boolean, porHoraInicioFim As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa026", "NumOrdemTurma:Int32", "Processo:Int32", "Aluno", "Disciplina", "HorasPrevistas:Double", "HorasFaltas:Double", "HorasRecuperadas:Double", "HorasFrequentadas:Double", "Percentagem:Double")
            ' the lesson length: a value, or the lengths by school year (of the class's year)
            Dim valor = If(TypeOf valorTempo Is Dictionary(Of Integer, Double), New UtilService().DaValorFormulaParaMinutosTempoLectivo(idTurma, DirectCast(valorTempo, Dictionary(Of Integer, Double)), 0), CDbl(If(valorTempo, 0)))
            Dim horasTempo = CursoService.MinutosDoTempo(valor) / 60
            ' Every absence of the class, with no date range, filtered per student and subject
            ' below.
            Dim faltas = FaltasAlunos({idTurma}, Nothing, Nothing, porHoraInicioFim)
            Dim disciplinas = New TurmaService().DaListaDisciplinasTurmaDataTable(idTurma, 1)
            For Each a As DataRow In AlunosOrdenados(idTurma, False, False).Rows
                Dim idA = RI(a, "fk_aluno")
                For Each d As DataRow In disciplinas.Rows
                    Dim idD = CInt(d("PK_Disciplina"))
                    Dim previstas = CDbl(d("CargaHoraria"))
                    Dim f = faltas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA AndAlso RI(x, "pk_disciplina") = idD).ToList()
                    Dim hf = f.Sum(Function(x) RD(x, "ft")), hr = If(comRecuperacao, f.Sum(Function(x) RD(x, "recuperadas")), 0)
                    ' Periods become hours here, and both the absences and the recovered amounts
                    ' are multiplied because both sit inside the single-line If.
                    If Not porHoraInicioFim Then hf *= horasTempo : hr *= horasTempo
                    ' Attended hours are planned − absent + recovered, floored at 0: 100 − 12 + 4
                    ' gives 92, so Percentagem is 92.
                    Dim freq = Math.Max(previstas - hf + hr, 0)
                    dt.Rows.Add(RI(a, "numeroordemturma"), RI(a, "numeroprocesso"), RS(a, "nome"), CStr(d("NomeExtenso")), previstas, Math.Round(hf, 2), Math.Round(hr, 2), Math.Round(freq, 2),
                                If(previstas > 0, Math.Round(freq * 100 / previstas, 2), 0))
                Next
            Next
            Return dt
        End Function

        ''' <summary>The class directors' hours for the guardians, of the school's classes in the school year: Curso, Turma, DirectorTurma, Atendimento.</summary>
        Public Function ImprimirMapa076(anoLectivo As Integer, idEscola As Integer, anoCurricular123 As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa076", "Curso", "Turma", "DirectorTurma", "Atendimento")
            Dim ts As New TurmaService
            ' Same selection and order as Directores, adding the class's attendance hours for
            ' guardians.
            For Each r As DataRow In PQ("SELECT t.pk_turma, coalesce(c.designacao, '') AS curso, coalesce(p.nome, '') AS director, coalesce(t.horarioatendimento, '') AS atendimento FROM turma t " &
                                       "LEFT JOIN curso c ON c.pk_curso = t.fk_curso LEFT JOIN professor p ON p.pk_professor = t.fk_professordirectorturma LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano " &
                                       "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) ORDER BY c.designacao, a.ordem, t.designacao", "a", anoLectivo, "e", idEscola).Rows
                dt.Rows.Add(RS(r, "curso"), ts.DaNomeDaTurma(RI(r, "pk_turma"), anoCurricular123), RS(r, "director"), RS(r, "atendimento"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The week's timetable of a class: Hora ("start - end"), then per day (Segunda .. Sabado)
        ''' Disciplina_, Professor_ (short name when asked), Sala_.
        ''' </summary>
        Public Function ImprimirMapa077(idEscola As Integer, idTurma As Integer, datas As List(Of Date), inicioAno As Date, fimAno As Date, porHoraInicioFim As Boolean, nomeReduzido As Boolean) As DataTable
            ' The class's timetable lessons, with the other filters left at 0.
            Dim aulas = HorariosService.AulasDoHorario(idTurma, 0, 0, 0)
            Return GrelhaComHora(aulas, datas, nomeReduzido)
        End Function

        Friend Shared Function GrelhaComHora(aulas As DataTable, datas As List(Of Date), nomeReduzido As Boolean) As DataTable
            If nomeReduzido Then
                ' Swapping in the short name writes into the caller's table, keeping the full name
                ' where no short name exists.
                For Each r As DataRow In aulas.Rows
                    If RS(r, "nomereduzido") <> "" Then r("professor") = r("nomereduzido")
                Next
            End If
            ' The week runs from the earliest to the latest date given, or from today to six days
            ' later when no dates are given.
            Dim di = If(datas IsNot Nothing AndAlso datas.Count > 0, datas.Min(), Date.Today)
            Dim df = If(datas IsNot Nothing AndAlso datas.Count > 0, datas.Max(), Date.Today.AddDays(6))
            Dim g = HorariosService.GrelhaSemana(aulas, di, df)
            ' Hora becomes the first column of the grid.
            g.Columns.Add("Hora", GetType(String)).SetOrdinal(0)
            For Each r As DataRow In g.Rows
                ' When start or end is empty, trimming drops the loose separator, so "08:30 - "
                ' gives "08:30".
                r("Hora") = (CStr(r("HoraInicio")) & " - " & CStr(r("HoraTermo"))).Trim(" "c, "-"c)
            Next
            Return g
        End Function

    End Class

    Partial Public Class ImpressoesServiceNew

        ''' <summary>The week's timetable of a teacher in the school year (classes in the subject cells), as ImprimirMapa077.</summary>
        Public Function ImprimirMapa077c(idEscola As Integer, anoLectivo As Integer, idProfessor As Integer, datas As List(Of Date), inicio As Object, fim As Object, anoCurricular123 As Boolean, porHoraInicioFim As Boolean) As DataTable
            Dim aulas = HorariosService.AulasDoHorario(0, idProfessor, idEscola, anoLectivo)
            Dim ts As New TurmaService
            For Each r As DataRow In aulas.Rows
                ' Each subject cell gets the class name in brackets, so a teacher's grid shows
                ' which class each lesson belongs to.
                r("disciplina") = RS(r, "disciplina") & " (" & ts.DaNomeDaTurma(RI(r, "fk_turma"), anoCurricular123) & ")"
            Next
            ' Short names are never used here, since the cells show the teacher's own lessons.
            Return ImpressoesService.GrelhaComHora(aulas, datas, False)
        End Function

    End Class

    ''' <summary>Look-ups the report data needs that no caller asks of the services directly.</summary>
    Friend Class TurmaServiceApoio

        ''' <summary>The shifts of a subject in a class.</summary>
        Public Function OfertasDaDisciplina(idTurma As Integer, idDisciplina As Integer) As List(Of Integer)
            ' The shift ids of the subject's curricular offers in the class, in ascending order.
            Return PInts("SELECT ot.pk_ofertaturno FROM ofertaturno ot JOIN (" & SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d) x ON x.pk_ofertacurricular = ot.fk_ofertacurricular ORDER BY 1",
                         "t", idTurma, "d", idDisciplina)
        End Function

    End Class

End Namespace
