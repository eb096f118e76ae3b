Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>SQL pieces of the maps of lessons, hours and absences of the professional classes.</summary>
    Friend Module SqlMapas

        ''' <summary>Lessons (ps) with their subject offer (x: subject, component, curricular year), teacher (p) and module (mo).</summary>
        Public Const SqlSumarios As String =
            "FROM professorsumario ps JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular " &
            "LEFT JOIN professor p ON p.pk_professor = ps.fk_professor LEFT JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = ps.fk_distribuicaomodulo " &
            "LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular "

        ''' <summary>
        ''' Hours of a lesson: from its start and end (with @hif and both given), else its lesson times times @min: the minutes
        ''' of a lesson time, or the hours of one (at most 1.5) as the module's formula per year gives them.
        ''' </summary>
        Public Const SqlHorasSumario As String =
            "(CASE WHEN @hif AND ps.horainicio ~ '^[0-9]{1,2}:[0-9]{2}$' AND ps.horafim ~ '^[0-9]{1,2}:[0-9]{2}$' " &
            "THEN extract(epoch FROM (ps.horafim::time - ps.horainicio::time)) / 3600.0 ELSE coalesce(ps.numerotempos, 1) * (CASE WHEN @min::float8 <= 1.5 THEN @min::float8 * 60 ELSE @min::float8 END) / 60.0 END)"

        ''' <summary>Absences (ttf: one lesson time each) with the lesson (ps), the student's enrolment (m) and subject offer (x); tf the type.</summary>
        Public Const SqlFaltas As String =
            "FROM tempotipofalta ttf JOIN linhamatriculafalta lf ON lf.pk_linhamatriculafalta = ttf.fk_linhamatriculafalta " &
            "JOIN linhamatricula lm ON lm.pk_linhamatricula = lf.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
            "JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular " &
            "LEFT JOIN professorsumario ps ON ps.pk_professorsumario = ttf.fk_professorsumario LEFT JOIN tipofalta tf ON tf.pk_tipofalta = ttf.fk_tipofalta " &
            "LEFT JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = ps.fk_distribuicaomodulo LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular "

        ''' <summary>Grades of modules (lmm) with the enrolment (m), the module (mo) and the subject offer (x).</summary>
        Public Const SqlNotas As String =
            "FROM linhamatriculamodulo lmm JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
            "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
            "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular JOIN turma t ON t.pk_turma = m.fk_turma "

        ''' <summary>
        ''' Formats a nullable date as day-month-year, such as 05-03-2024, and gives an empty string
        ''' when there is no value, so report columns never hold a null date.
        ''' </summary>
        Public Function Data(d As Date?) As String
            Return If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), "")
        End Function

        ''' <summary>"code - designation" of a module row (columns codigo, numero, designacao).</summary>
        Public Function NomeModulo(r As DataRow) As String
            ' Prefers the module's code, then its number when it is above 0, else nothing; for
            ' example, codigo "", numero 3 and designacao "Soldadura" give cod "3".
            Dim cod = If(RS(r, "codigo") <> "", RS(r, "codigo"), If(RI(r, "numero") > 0, CStr(RI(r, "numero")), ""))
            ' The " - " separator appears only when both parts are present, so the example above
            ' gives "3 - Soldadura", a row with only a code gives just the code, and Trim removes
            ' edge spaces from the parts.
            Return (cod & If(cod <> "" AndAlso RS(r, "designacao") <> "", " - ", "") & RS(r, "designacao")).Trim()
        End Function

        ''' <summary>The class and the other classes of its course offer.</summary>
        Public Function TurmasCurso(idTurma As Integer) As List(Of Integer)
            ' Keeps only positive ids from the course's class list. The Function line above is the
            ' only way the hours queries of ImprimirPautaAvaliacaoModulos cover all classes of an
            ' offer when horas3AnosCurso is set.
            Dim l = New TurmaService().DaLista3TurmasCurso(idTurma, 0).Where(Function(t) t > 0).ToList()
            ' Makes sure the requested class is always in the list, even when the course lookup
            ' returns nothing for it.
            If Not l.Contains(idTurma) Then l.Add(idTurma)
            Return l
        End Function

        ''' <summary>The minutes of a lesson time in the school year of a class (anolectivo.minutostempolectivo), 45 when not set.</summary>
        Public Function MinutosTurma(idTurma As Integer) As Double
            ' Takes the first school-year row by key when several share the class's year. A
            ' missing minute value becomes 0 in the query, so the check below treats it as unset.
            Dim m = PInt("SELECT coalesce(a.minutostempolectivo, 0) FROM turma t JOIN anolectivo a ON a.ano = t.anolectivo WHERE t.pk_turma = @t ORDER BY a.pk_anolectivo LIMIT 1", "t", idTurma)
            ' Any value that is not positive falls back to 45 minutes per lesson time. Callers use
            ' the result as @min in SqlHorasSumario and in counts of absences.
            Return If(m > 0, m, 45)
        End Function

        ''' <summary>The percentage of the hours given that were attended, one decimal.</summary>
        Public Function Percentagem(dadas As Double, faltas As Double) As Double
            ' Guards the division below. A class with no hours given reports 0%, not an error.
            If dadas <= 0 Then Return 0
            ' Absences beyond the hours given clamp to 0%. For example, 20 hours given and 3
            ' missed give 17 * 100 / 20 = 85.0.
            Return Math.Round(Math.Max(0, dadas - faltas) * 100 / dadas, 1)
        End Function

    End Module

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The hours each student attended per day (P012 monthly, P042 by dates): IDAluno,
        ''' NumeroProcesso, NumeroOrdem, NomeAluno, Horas1..HorasN (one per entry of dias: a day
        ''' of the month when mes is given, else a date; "0" is an unused column), Total (hours)
        ''' and DisAReceber (days with at least minimoHoras attended, none once the student has
        ''' faltasPerdeSubsidio or more absences when that is above 0).
        ''' </summary>
        Public Function ImprimirHorasAlunosDiario(idTurma As Integer, mes As Integer, ano As Integer, dias As List(Of String), minimoHoras As Double, minutosTempo As Double,
                                                  incluirRecuperadas As Boolean, faltasPerdeSubsidio As Integer, incluirFCT As Boolean, incluirSumariosFCTNormais As Boolean,
                                                  porHoraInicioFim As Boolean, recuperacaoPorDataSumario As Boolean, matriculas As List(Of Integer)) As DataTable
            ' A null dias is treated as empty, which leaves only the fixed columns and Total and
            ' DisAReceber.
            Dim lista = If(dias, New List(Of String))
            Dim cols As New List(Of String) From {"IDAluno:Int32", "NumeroProcesso:Int32", "NumeroOrdem:Int32", "NomeAluno"}
            ' There is one HorasN column for every entry of dias, invalid ones included, so column
            ' i+1 always lines up with datas(i) below.
            For i = 1 To lista.Count : cols.Add("Horas" & i & ":Double") : Next
            cols.Add("Total:Double") : cols.Add("DisAReceber:Int32")
            Dim dt = NovaTabela("HorasAlunosDiario", cols.ToArray())
            ' datas runs parallel to lista. An entry that cannot be turned into a date is kept as
            ' Nothing, so its column exists but stays at 0.
            Dim datas As New List(Of Date?)
            For Each d In lista
                Dim dd As Date, n As Integer
                ' In monthly mode each entry is a day number checked against the month's length.
                ' For example, "30" with mes = 2 becomes Nothing, and "15" with mes = 3 and ano =
                ' 2024 becomes 15 March.
                If mes > 0 AndAlso Integer.TryParse(d, n) AndAlso n >= 1 AndAlso n <= Date.DaysInMonth(ano, mes) Then
                    datas.Add(New Date(ano, mes, n))
                ElseIf mes = 0 AndAlso d <> "0" AndAlso Date.TryParse(d, Globalization.CultureInfo.GetCultureInfo("pt-PT"), Globalization.DateTimeStyles.None, dd) Then
                    datas.Add(dd.Date)
                Else
                    datas.Add(Nothing)
                End If
            Next
            ' Only real dates are sent to the queries as the @d array, so the SQL never sees the
            ' empty slots.
            Dim validas = datas.Where(Function(x) x.HasValue).Select(Function(x) x.Value).ToArray()
            Dim dadas As New Dictionary(Of Date, Double)
            ' Sums the hours of all lessons of the class on each requested day with
            ' SqlHorasSumario. Lessons whose subject name contains FCT count only when incluirFCT
            ' or incluirSumariosFCTNormais is set.
            For Each r As DataRow In PQ("SELECT ps.datasumario::date AS dia, sum(" & SqlHorasSumario & ") AS horas " & SqlSumarios &
                                       "WHERE ps.fk_turma = @t AND ps.datasumario::date = ANY(@d) AND (@fct OR coalesce(x.nomeextenso, '') NOT ILIKE '%FCT%' OR @fctn) GROUP BY 1",
                                       "t", idTurma, "d", validas, "hif", porHoraInicioFim, "min", minutosTempo, "fct", incluirFCT, "fctn", incluirSumariosFCTNormais).Rows
                ' Keyed by date alone, so the lesson hours of a day are shared by every student of
                ' the class.
                dadas(CDate(r("dia")).Date) = RD(r, "horas")
            Next
            Dim faltas As New Dictionary(Of String, Double)
            ' Each absence row is one lesson time, so hours are count * minutosTempo / 60.
            ' Recovered absences are left out unless incluirRecuperadas is set.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, lf.datafalta::date AS dia, count(*) * @min / 60.0 AS horas " & SqlFaltas &
                                       "WHERE m.fk_turma = @t AND lf.datafalta::date = ANY(@d) AND (@rec OR NOT ttf.recuperada) GROUP BY 1, 2",
                                       "t", idTurma, "d", validas, "min", minutosTempo, "rec", incluirRecuperadas).Rows
                ' The key is student id plus the day as yyyyMMdd, for example "812_20240315". The
                ' loop below rebuilds the same format to look it up.
                faltas(RI(r, "fk_aluno") & "_" & CDate(r("dia")).ToString("yyyyMMdd")) = RD(r, "horas")
            Next
            Dim totalFaltas As New Dictionary(Of Integer, Integer)
            ' The total of absences is only queried when a threshold is set. It counts lesson
            ' times, not hours, over all dates of the class, and recovered absences never count
            ' toward it.
            If faltasPerdeSubsidio > 0 Then
                For Each r As DataRow In PQ("SELECT m.fk_aluno, count(*) AS n " & SqlFaltas & "WHERE m.fk_turma = @t AND NOT ttf.recuperada GROUP BY 1", "t", idTurma).Rows
                    totalFaltas(RI(r, "fk_aluno")) = RI(r, "n")
                Next
            End If
            Dim ms = PArr(matriculas)
            ' When the enrolment array is empty, cardinality is 0 and every student of the class
            ' is listed. Otherwise only the given enrolments are, in class order and then by name.
            For Each a As DataRow In PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t AND (cardinality(@m::int[]) = 0 OR m.pk_matricula = ANY(@m)) ORDER BY m.numeroordemturma, i.nome", "t", idTurma, "m", ms).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim row = dt.NewRow()
                row("IDAluno") = idA : row("NumeroProcesso") = RI(a, "numeroprocesso") : row("NumeroOrdem") = RI(a, "numeroordemturma") : row("NomeAluno") = RS(a, "nome")
                ' diasReceber is inferred as Integer from its literal; total accumulates hours for
                ' the Total column.
                Dim total As Double = 0, diasReceber = 0
                For i = 0 To datas.Count - 1
                    Dim h As Double = 0
                    ' A column with no date, or a day with no lessons for the class, stays at 0
                    ' hours, even when the student has absences recorded that day.
                    If datas(i).HasValue AndAlso dadas.ContainsKey(datas(i).Value) Then
                        Dim k = idA & "_" & datas(i).Value.ToString("yyyyMMdd")
                        ' Hours attended are the day's hours given minus the student's absence
                        ' hours, never below 0. For example, 6 h given and 4 absences at 45
                        ' minutes (3 h) give 3.
                        h = Math.Round(Math.Max(0, dadas(datas(i).Value) - If(faltas.ContainsKey(k), faltas(k), 0)), 2)
                    End If
                    row("Horas" & (i + 1)) = h
                    total += h
                    ' A day counts toward DisAReceber only when something was attended and the
                    ' minimum is reached. With minimoHoras 0, any day with positive hours counts.
                    If h > 0 AndAlso h >= minimoHoras Then diasReceber += 1
                Next
                ' Reaching the absence threshold cancels every day of the period, whatever the
                ' daily hours were.
                If faltasPerdeSubsidio > 0 AndAlso totalFaltas.ContainsKey(idA) AndAlso totalFaltas(idA) >= faltasPerdeSubsidio Then diasReceber = 0
                row("Total") = Math.Round(total, 2) : row("DisAReceber") = diasReceber
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The list of the class (P004): FKAluno, Numero, Nome, DataNascimento, Idade (on
        ''' dataIdade), EscalaoASE, NEE, and Disc1..Disc14 marked "X" where the student is enrolled
        ''' in the subject offers inicio to fim of the list.
        ''' </summary>
        Public Function ImprimirRelacaodeTurma(idTurma As Integer, ofertas As List(Of Integer), inicio As Integer, fim As Integer, numeroProcesso As Boolean,
                                               alfabetica As Boolean, dataIdade As Date) As DataTable
            Dim cols As New List(Of String) From {"FKAluno:Int32", "Numero:Int32", "Nome", "DataNascimento", "Idade:Int32", "EscalaoASE", "NEE"}
            For i = 1 To 14 : cols.Add("Disc" & i) : Next
            Dim dt = NovaTabela("RelacaoTurma", cols.ToArray())
            ' Picks the 1-based positions inicio to fim of the offer list, capped at 14 columns.
            ' For example, inicio 3 and fim 20 skip 2 and take 18, and then only 14 remain. A fim
            ' below inicio selects nothing.
            Dim sel = If(ofertas, New List(Of Integer)).Skip(Math.Max(0, inicio - 1)).Take(Math.Max(0, fim - inicio + 1)).Take(14).ToList()
            ' Keys are "student_offer" pairs from every enrolment line of the class, so the marks
            ' below are just set lookups.
            Dim inscritos As New HashSet(Of String)
            For Each r As DataRow In PQ("SELECT m.fk_aluno, ot.fk_ofertacurricular FROM matricula m JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula " &
                                       "JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno WHERE m.fk_turma = @t", "t", idTurma).Rows
                inscritos.Add(RI(r, "fk_aluno") & "_" & RI(r, "fk_ofertacurricular"))
            Next
            ' Adds the ASE level and special-needs columns by rewriting the select list, which
            ' needs that exact leading text in SqlAlunosTurma. For order, alfabetica wins over
            ' numeroProcesso, and the class order number is the default.
            For Each a As DataRow In PQ(SqlAlunosTurma.Replace("SELECT m.pk_matricula,", "SELECT m.pk_matricula, m.escalaoase, m.alunocomnee,") & "WHERE m.fk_turma = @t ORDER BY " &
                                       If(alfabetica, "i.nome", If(numeroProcesso, "i.numeroprocesso", "m.numeroordemturma")), "t", idTurma).Rows
                Dim row = dt.NewRow()
                Dim nasc = RDN(a, "nascimento")
                row("FKAluno") = RI(a, "fk_aluno")
                ' The number column shows the process number or the class order number, matching
                ' the numbering choice used for sorting.
                row("Numero") = If(numeroProcesso, RI(a, "numeroprocesso"), RI(a, "numeroordemturma"))
                row("Nome") = RS(a, "nome")
                row("DataNascimento") = Data(nasc)
                row("Idade") = Idade(nasc, dataIdade)
                ' Maps the level to a letter: 1 gives "A", 2 gives "B", and so on. A level of 0 or
                ' below leaves the cell empty.
                row("EscalaoASE") = If(RI(a, "escalaoase") > 0, Chr(Asc("A"c) + RI(a, "escalaoase") - 1), "")
                row("NEE") = If(RB(a, "alunocomnee"), "Sim", "")
                ' Only the first sel.Count Disc columns are filled; the rest keep no value for
                ' this row.
                For i = 0 To sel.Count - 1
                    row("Disc" & (i + 1)) = If(inscritos.Contains(RI(a, "fk_aluno") & "_" & sel(i)), "X", "")
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The lesson summaries of a class between two dates, of a teacher (all when 0): Data,
        ''' HoraInicio, HoraFim, Tempos, Disciplina, Modulo, NumeroLicao, Sumario, IDProfessor,
        ''' Professor, Faltas (the numbers of the students absent); work placement (FCT) lessons
        ''' only with incluirFCT.
        ''' </summary>
        Public Function ImprimirSumariosDocente(idTurma As Integer, dataDe As Date, dataAte As Date, idProfessor As Integer, ordemNatural As Boolean, porDisciplina As Boolean,
                                                incluirFCT As Boolean, anoCurricular123 As Boolean, porHoraInicioFim As Boolean, porNumeroProcesso As Boolean) As DataTable
            ' Only idTurma, the dates, the teacher, porDisciplina, incluirFCT and
            ' porNumeroProcesso reach Sumarios, so the other flags do not change the result.
            Return Sumarios(idTurma, dataDe, dataAte, idProfessor, porDisciplina, incluirFCT, porNumeroProcesso)
        End Function

        ''' <summary>The lesson summaries of a class between two dates by subject (P028), as ImprimirSumariosDocente.</summary>
        Public Function ImprimirSumariosDisciplina(idTurma As Integer, dataDe As Date, dataAte As Date, idProfessor As Integer, ordemNatural As Boolean, anoCurricular123 As Boolean,
                                                   porHoraInicioFim As Boolean, porNumeroOrdem As Boolean) As DataTable
            ' The subject report always orders by subject and always includes FCT lessons. It
            ' numbers students by process number unless porNumeroOrdem is set.
            Return Sumarios(idTurma, dataDe, dataAte, idProfessor, True, True, Not porNumeroOrdem)
        End Function

        ''' <summary>
        ''' Works in two passes. Absences are first grouped per lesson into lists of student
        ''' numbers, and then each lesson row looks its list up by lesson id.
        ''' </summary>
        Private Function Sumarios(idTurma As Integer, dataDe As Date, dataAte As Date, idProfessor As Integer, porDisciplina As Boolean, incluirFCT As Boolean, porNumeroProcesso As Boolean) As DataTable
            Dim dt = NovaTabela("Sumarios", "Data", "HoraInicio", "HoraFim", "Tempos:Int32", "Disciplina", "Modulo", "NumeroLicao:Int32", "Sumario", "IDProfessor:Int32", "Professor", "Faltas")
            Dim faltas As New Dictionary(Of Integer, List(Of String))
            ' DISTINCT lists a student once per lesson even when several lesson times were missed,
            ' and ORDER BY 2 keeps the numbers ascending. The "< @ate + 1" bound takes in the
            ' whole last day.
            For Each r As DataRow In PQ("SELECT DISTINCT ttf.fk_professorsumario, " & If(porNumeroProcesso, "coalesce(i.numeroprocesso, 0)", "coalesce(m.numeroordemturma, 0)") & " AS num " & SqlFaltas &
                                       "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t AND lf.datafalta >= @de AND lf.datafalta < @ate::date + 1 ORDER BY 2",
                                       "t", idTurma, "de", dataDe, "ate", dataAte).Rows
                Dim k = RI(r, "fk_professorsumario")
                ' Creates the list on the first absence of a lesson; later rows for the same
                ' lesson append to it.
                If Not faltas.ContainsKey(k) Then faltas(k) = New List(Of String)
                faltas(k).Add(CStr(RI(r, "num")))
            Next
            ' Filters by teacher only when idProfessor is not 0. Lessons are ordered by subject or
            ' by teacher name, then by date and start time.
            For Each r As DataRow In PQ("SELECT ps.pk_professorsumario, ps.datasumario, ps.horainicio, ps.horafim, coalesce(ps.numerotempos, 1) AS tempos, x.nomeextenso, x.ordem, " &
                                       "mo.codigo, mo.numero, mo.designacao, ps.numerolicao, ps.sumario, ps.fk_professor, coalesce(p.nome, '') AS professor " & SqlSumarios &
                                       "WHERE ps.fk_turma = @t AND ps.datasumario >= @de AND ps.datasumario < @ate::date + 1 AND (@p = 0 OR ps.fk_professor = @p) " &
                                       "AND (@fct OR coalesce(x.nomeextenso, '') NOT ILIKE '%FCT%') ORDER BY " & If(porDisciplina, "x.ordem, x.nomeextenso, ", "p.nome, ") & "ps.datasumario, ps.horainicio",
                                       "t", idTurma, "de", dataDe, "ate", dataAte, "p", idProfessor, "fct", incluirFCT).Rows
                Dim k = RI(r, "pk_professorsumario")
                ' The Faltas cell joins the absent students' numbers with commas, and it is empty
                ' for a lesson with no recorded absences.
                dt.Rows.Add(Data(RDN(r, "datasumario")), RS(r, "horainicio"), RS(r, "horafim"), RI(r, "tempos"), RS(r, "nomeextenso"), NomeModulo(r), RI(r, "numerolicao"),
                            RS(r, "sumario"), RI(r, "fk_professor"), RS(r, "professor"), If(faltas.ContainsKey(k), String.Join(", ", faltas(k)), ""))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The data of a work placement (FCT) contract: NomeAluno, Processo, NomeCurso, Turma,
        ''' Empresa, MoradaEmpresa, DataInicio, DataFim, Orientador, Monitor.
        ''' </summary>
        Public Function ImprimirContratoFormacaoFCT(dto As DTOAlunosFCTEstagio) As DataTable
            Dim dt = NovaTabela("ContratoFCT", "NomeAluno", "Processo:Int32", "NomeCurso", "Turma", "Empresa", "MoradaEmpresa", "DataInicio", "DataFim", "Orientador", "Monitor")
            ' A null contract still yields the table with its columns and no rows.
            If dto Is Nothing Then Return dt
            ' The LEFT JOINs keep the enrolment row even without a placement. With @s = 0 any
            ' placement may match, and ORDER BY with LIMIT 1 takes the earliest. The company is
            ' the placement's, or else the one in the DTO.
            For Each r As DataRow In PQ("SELECT coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo, coalesce(c.designacao, '') AS curso, coalesce(t.designacao, '') AS turma, " &
                                       "coalesce(e.nome, '') AS empresa, coalesce(e.morada, '') AS morada, s.datainicio, s.datafim FROM matriculaalunofct f " &
                                       "LEFT JOIN identaluno i ON i.pk_identaluno = f.fk_aluno LEFT JOIN turma t ON t.pk_turma = f.fk_turma LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                                       "LEFT JOIN alunofctestagio s ON s.fk_matriculaalunofct = f.pk_matriculaalunofct AND (@s = 0 OR s.pk_alunofctestagio = @s) " &
                                       "LEFT JOIN empresa e ON e.pk_empresa = coalesce(s.fk_empresa, @e) WHERE f.pk_matriculaalunofct = @f ORDER BY s.datainicio LIMIT 1",
                                       "f", dto._FKMatriculaAlunoFCT, "s", dto._PKMatriculaAlunoFCTEstagio, "e", dto._FKEmpresa).Rows
                ' Supervisor and monitor names come straight from the DTO and are not read from
                ' the database.
                dt.Rows.Add(RS(r, "nome"), RI(r, "processo"), RS(r, "curso"), RS(r, "turma"), RS(r, "empresa"), RS(r, "morada"), Data(RDN(r, "datainicio")), Data(RDN(r, "datafim")),
                            dto._NomeOrientador, dto._NomeMonitor)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The grades of one module of a subject of a class (all modules when idModulo is 0):
        ''' Numero, Nome, Modulo, Nota, DataNota, DataNotaHistorico (the earlier grades' dates),
        ''' HorasDadas, HorasFaltas (with calculaHoras). Grades of 0 are left out with
        ''' removerNotasZero, equivalences with semEquivalencias, failed grades (below 10) with
        ''' escondeReprovado.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoModulos(idTurma As Integer, idDisciplina As Integer, idModulo As Integer, idEscola As Integer, inicio As Date, fim As Date,
                                                      numeroProcesso As Boolean, alfabetica As Boolean, idComponenteFormacao As Integer, calculaHoras As Boolean,
                                                      incluirRecuperadas As Boolean, removerNotasZero As Boolean, semEquivalencias As Boolean, horas3AnosCurso As Boolean,
                                                      codigoMISI As String, porHoraInicioFim As Boolean, escondeReprovado As Boolean) As DataTable
            Dim dt = NovaTabela("AvaliacaoModulos", "Numero:Int32", "Nome", "Modulo", "Nota", "DataNota", "DataNotaHistorico", "HorasDadas:Double", "HorasFaltas:Double",
                                "NumProcesso:Int32", "Classificacao", "ClassificacaoNumero:Double", "Aprovado", "NotaObs", "IdLinhaMatriculaModulo:Int32")
            ' With horas3AnosCurso, hours, absences and grades are gathered from every class of
            ' the course offer; otherwise they come from this class alone.
            Dim turmas = If(horas3AnosCurso, TurmasCurso(idTurma), New List(Of Integer) From {idTurma})
            ' The lesson length of the requested class is used for all classes in the list.
            Dim minutos = MinutosTurma(idTurma)
            Dim dadas As New Dictionary(Of Integer, Double)
            Dim faltas As New Dictionary(Of String, Double)
            ' Without calculaHoras both dictionaries stay empty, so HorasDadas and HorasFaltas are
            ' 0 on every row.
            If calculaHoras Then
                ' Hours given per module of the subject across the classes; lessons with no module
                ' are grouped under key 0.
                For Each r As DataRow In PQ("SELECT coalesce(dm.fk_modulocurricular, 0) AS modulo, sum(" & SqlHorasSumario & ") AS h " & SqlSumarios &
                                           "WHERE ps.fk_turma = ANY(@t) AND x.pk_disciplina = @d GROUP BY 1", "t", turmas.ToArray(), "d", idDisciplina, "hif", porHoraInicioFim, "min", minutos).Rows
                    dadas(RI(r, "modulo")) = RD(r, "h")
                Next
                ' Absence hours per student and module, count * minutes / 60, keyed
                ' "student_module" to match the lookup in the loop below.
                For Each r As DataRow In PQ("SELECT m.fk_aluno, coalesce(dm.fk_modulocurricular, 0) AS modulo, count(*) * @min / 60.0 AS h " & SqlFaltas &
                                           "WHERE m.fk_turma = ANY(@t) AND x.pk_disciplina = @d AND (@rec OR NOT ttf.recuperada) GROUP BY 1, 2",
                                           "t", turmas.ToArray(), "d", idDisciplina, "min", minutos, "rec", incluirRecuperadas).Rows
                    faltas(RI(r, "fk_aluno") & "_" & RI(r, "modulo")) = RD(r, "h")
                Next
            End If
            ' One query loads every grade of the subject, optionally one module only, with the
            ' dates of the earlier grades from the history table joined as a comma-separated list.
            Dim notas = PQ("SELECT m.fk_aluno, lmm.pk_linhamatriculamodulo, mo.pk_modulocurricular, mo.codigo, mo.numero, mo.designacao, lmm.nota, lmm.datanota, lmm.equivalencia, " &
                           "(SELECT string_agg(to_char(h.datanota, 'DD-MM-YYYY'), ', ' ORDER BY h.datanota) FROM linhamatriculamodulohistorico h WHERE h.fk_linhamatriculamodulo = lmm.pk_linhamatriculamodulo) AS historico " &
                           SqlNotas & "WHERE m.fk_turma = ANY(@t) AND x.pk_disciplina = @d AND (@m = 0 OR mo.pk_modulocurricular = @m) ORDER BY mo.numero, mo.codigo",
                           "t", turmas.ToArray(), "d", idDisciplina, "m", idModulo)
            For Each a As DataRow In AlunosPauta(idTurma, alfabetica).Rows
                Dim idA = RI(a, "fk_aluno")
                ' Scans all grade rows for each student, so a student without grades gives no rows
                ' at all.
                For Each n In notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "fk_aluno") = idA)
                    Dim nota = RS(n, "nota")
                    ' The grade is blanked in steps: an equivalence, then a literal 0, then a
                    ' failed grade, each only when its flag is set. The row is still added with an
                    ' empty grade.
                    If semEquivalencias AndAlso RB(n, "equivalencia") Then nota = ""
                    If removerNotasZero AndAlso nota.Trim() = "0" Then nota = ""
                    If escondeReprovado AndAlso nota <> "" AndAlso TurmaService.NotaNumero(nota) < 9.5 Then nota = ""
                    Dim dn = RDN(n, "datanota")
                    ' A grade dated outside inicio to fim (whole days) is blanked too. A grade
                    ' with no date is kept.
                    If dn.HasValue AndAlso (dn.Value.Date < inicio.Date OrElse dn.Value.Date > fim.Date) Then nota = ""
                    Dim idM = RI(n, "pk_modulocurricular")
                    Dim k = idA & "_" & idM
                    ' A grade that is no number (a note such as "NA") is the row's note; a number is its classification
                    ' (0 when there is none) and passes at 9.5.
                    Dim numero As Double
                    ' Commas become dots before parsing: "12,5" gives 12.5 and "Aprovado", while
                    ' "9" gives "Não aprovado". An empty grade fails to parse, so it gets
                    ' classification 0 and no approval text.
                    Dim eNumero = Double.TryParse(nota.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, numero)
                    dt.Rows.Add(If(numeroProcesso, RI(a, "numeroprocesso"), RI(a, "numeroordemturma")), RS(a, "nome"), NomeModulo(n), nota, If(nota = "", "", Data(dn)), RS(n, "historico"),
                                If(dadas.ContainsKey(idM), Math.Round(dadas(idM), 2), 0), If(faltas.ContainsKey(k), Math.Round(faltas(k), 2), 0),
                                RI(a, "numeroprocesso"), nota, If(eNumero, numero, 0), If(eNumero, If(numero >= 9.5, "Aprovado", "Não aprovado"), ""),
                                If(nota <> "" AndAlso Not eNumero, nota, ""), RI(n, "pk_linhamatriculamodulo"))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The training plan of a course offer (P008): Componente, Disciplina, Modulo (with
        ''' incluirModulos), Ano1, Ano2, Ano3 (the hours, or lesson times with emTempos, of each
        ''' curricular year's class) and Total.
        ''' </summary>
        Public Function ImprimirPlanoFormacaoCurso(idTurma1 As Integer, idTurma2 As Integer, idTurma3 As Integer, incluirModulos As Boolean, ordemNatural As Boolean,
                                                   porOrdemLecionada As Boolean, emTempos As Boolean) As DataTable
            Dim dt = NovaTabela("PlanoFormacao", "Componente", "Disciplina", "Modulo", "Ano1:Double", "Ano2:Double", "Ano3:Double", "Total:Double")
            ' The three class ids are the three curricular years; a class's index in this array
            ' picks the Ano1, Ano2 or Ano3 column.
            Dim turmas = {idTurma1, idTurma2, idTurma3}
            ' The lesson length comes from the first class id above 0.
            Dim minutos = MinutosTurma(turmas.FirstOrDefault(Function(t) t > 0))
            ' With emTempos, hours are turned into lesson times. At 45 minutes f is 60 / 45, so a
            ' 30-hour module shows 40.0.
            Dim f = If(emTempos AndAlso minutos > 0, 60.0 / minutos, 1.0)
            If incluirModulos Then
                ' The order "9" is the ordemlec column, so porOrdemLecionada sorts modules by
                ' their teaching order before number or code.
                Dim rows = PQ("SELECT x.componente, x.nomeextenso, x.ordem, x.fk_turma, mo.codigo, mo.numero, mo.designacao, coalesce(mo.cargahoraria, 0) AS horas, coalesce(dm.ordem, 0) AS ordemlec " &
                              "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular " &
                              "WHERE x.fk_turma = ANY(@t) ORDER BY x.fk_componenteformacao, x.ordem, x.nomeextenso, " & If(porOrdemLecionada, "9, ", "") & If(ordemNatural, "mo.numero, mo.codigo", "mo.codigo, mo.numero"),
                              "t", turmas)
                For Each r As DataRow In rows.Rows
                    Dim anos(2) As Double
                    ' Each module row fills only its own year's column; the other two stay 0, and
                    ' Total is that same value.
                    anos(Array.IndexOf(turmas, RI(r, "fk_turma"))) = Math.Round(RD(r, "horas") * f, 1)
                    dt.Rows.Add(RS(r, "componente"), RS(r, "nomeextenso"), NomeModulo(r), anos(0), anos(1), anos(2), anos.Sum())
                Next
            Else
                ' Subjects are summed per "component#subject" key, and ordem keeps the first-seen
                ' query order for output.
                Dim porDisc As New Dictionary(Of String, Double())
                Dim ordem As New List(Of String)
                For Each r As DataRow In PQ(SqlDisciplinasOferta & "WHERE oc.fk_turma = ANY(@t) ORDER BY mc.fk_componenteformacao, mc.ordem, d.nomeextenso", "t", turmas).Rows
                    Dim k = RS(r, "componente") & "#" & RS(r, "nomeextenso")
                    If Not porDisc.ContainsKey(k) Then porDisc(k) = New Double(2) {} : ordem.Add(k)
                    ' Each offer's hours are rounded before they are added, so a subject offered
                    ' twice in one year sums both loads.
                    porDisc(k)(Array.IndexOf(turmas, RI(r, "fk_turma"))) += Math.Round(RD(r, "cargahoraria") * f, 1)
                Next
                For Each k In ordem
                    Dim p = k.Split("#"c)
                    ' Splits the key back into component and subject for the first two columns;
                    ' the module column is left empty.
                    dt.Rows.Add(p(0), p(1), "", porDisc(k)(0), porDisc(k)(1), porDisc(k)(2), porDisc(k).Sum())
                Next
            End If
            Return dt
        End Function

        ''' <summary>
        ''' The hours of the modules of a subject over the course offer's classes (P005): Modulo,
        ''' CargaHoraria, Ano10, Ano11, Ano12 (hours of lessons given in each year's class), Total.
        ''' </summary>
        Public Function ImprimirRelacaoHorasDisciplinaModulo(idTurma1 As Integer, idTurma2 As Integer, idTurma3 As Integer, idDisciplina As Integer, idMatriz As Integer,
                                                             ordemNatural As Boolean) As DataTable
            Dim dt = NovaTabela("HorasDisciplinaModulo", "Modulo", "CargaHoraria:Double", "Ano10:Double", "Ano11:Double", "Ano12:Double", "Total:Double")
            Dim turmas = {idTurma1, idTurma2, idTurma3}
            Dim minutos = MinutosTurma(turmas.FirstOrDefault(Function(t) t > 0))
            Dim dadas As New Dictionary(Of String, Double)
            ' Hours given per class and module are always computed from lesson times (hif false),
            ' never from start and end times.
            For Each r As DataRow In PQ("SELECT ps.fk_turma, dm.fk_modulocurricular, sum(" & SqlHorasSumario & ") AS h " & SqlSumarios &
                                       "WHERE ps.fk_turma = ANY(@t) AND x.pk_disciplina = @d GROUP BY 1, 2", "t", turmas, "d", idDisciplina, "hif", False, "min", minutos).Rows
                dadas(RI(r, "fk_turma") & "_" & RI(r, "fk_modulocurricular")) = RD(r, "h")
            Next
            ' Column 2 is the code and column 3 the number, so ordemNatural sorts by number first.
            ' When idMatriz is 0, any matrix is accepted.
            For Each r As DataRow In PQ("SELECT DISTINCT mo.pk_modulocurricular, mo.codigo, mo.numero, mo.designacao, coalesce(mo.cargahoraria, 0) AS horas FROM distribuicaomodulo dm " &
                                       "JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular " &
                                       "WHERE x.fk_turma = ANY(@t) AND x.pk_disciplina = @d AND (@mz = 0 OR x.pk_matrizcurricular = @mz) ORDER BY " & If(ordemNatural, "3, 2", "2, 3"),
                                       "t", turmas, "d", idDisciplina, "mz", idMatriz).Rows
                Dim h(2) As Double
                For i = 0 To 2
                    Dim k = turmas(i) & "_" & RI(r, "pk_modulocurricular")
                    ' An unset class slot (id 0) always shows 0 hours, even if lessons exist for
                    ' the module.
                    h(i) = If(turmas(i) > 0 AndAlso dadas.ContainsKey(k), Math.Round(dadas(k), 2), 0)
                Next
                ' CargaHoraria is the module's planned load; the year columns and Total are the
                ' hours actually given.
                dt.Rows.Add(NomeModulo(r), RD(r, "horas"), h(0), h(1), h(2), h.Sum())
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours of each student in the subjects of a class between two dates (P009):
        ''' IDAluno, Numero, Nome, Disciplina, HorasDadas, HorasFaltas, HorasAssistidas,
        ''' Percentagem; the lesson length of each subject offer comes from minutosPorOferta
        ''' (offer key), else 45 minutes.
        ''' </summary>
        Public Function ImprimirRelacaoHorasDisciplinaModuloAlunos(idTurma As Integer, dataInicio As Date, dataFim As Date, disciplinas As List(Of String), ofertas As List(Of String),
                                                                   minutosPorOferta As Dictionary(Of Integer, Double), incluirRecuperadas As Boolean, incluirSumariosFCT As Boolean,
                                                                   porHoraInicioFim As Boolean, recuperadasPelaDataSumario As Boolean) As DataTable
            Dim dt = NovaTabela("HorasAlunos", "IDAluno:Int32", "Numero:Int32", "Nome", "Disciplina", "HorasDadas:Double", "HorasFaltas:Double", "HorasAssistidas:Double", "Percentagem:Double")
            ' The keys of IdsDisciplinas(disciplinas) serve as the subject ids passed as @d.
            Dim ids = IdsDisciplinas(disciplinas).Keys.ToArray()
            ' The lesson length of each subject offer, 45 minutes when the map is null or has no
            ' entry for that offer.
            Dim minutos = Function(oferta As Integer) If(minutosPorOferta IsNot Nothing AndAlso minutosPorOferta.ContainsKey(oferta), minutosPorOferta(oferta), 45.0)
            Dim dadas As New Dictionary(Of Integer, Double)
            ' Lessons are read one by one, not summed in SQL, because the lesson length can differ
            ' per offer.
            For Each r As DataRow In PQ("SELECT x.pk_disciplina, x.pk_ofertacurricular, ps.horainicio, ps.horafim, coalesce(ps.numerotempos, 1) AS tempos " & SqlSumarios &
                                       "WHERE ps.fk_turma = @t AND ps.datasumario >= @di AND ps.datasumario < @df::date + 1 AND x.pk_disciplina = ANY(@d)",
                                       "t", idTurma, "di", dataInicio, "df", dataFim, "d", ids).Rows
                ' With porHoraInicioFim and both times present, the span between start and end is
                ' used. Otherwise it is lesson times × the offer's minutes, for example 2 × 50 /
                ' 60 ≈ 1.67 h.
                Dim h = If(porHoraInicioFim AndAlso RS(r, "horainicio") <> "" AndAlso RS(r, "horafim") <> "",
                           UtilService.CalculaDiferencaEntreHoras(RS(r, "horainicio"), RS(r, "horafim")).TotalHours, RI(r, "tempos") * minutos(RI(r, "pk_ofertacurricular")) / 60)
                ' Hours add up per subject over all its offers and are shared by every student.
                dadas(RI(r, "pk_disciplina")) = If(dadas.ContainsKey(RI(r, "pk_disciplina")), dadas(RI(r, "pk_disciplina")), 0) + h
            Next
            Dim faltas As New Dictionary(Of String, Double)
            ' Grouping by offer as well lets each offer's lesson length convert its absence count
            ' into hours.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, x.pk_disciplina, x.pk_ofertacurricular, count(*) AS n " & SqlFaltas &
                                       "WHERE m.fk_turma = @t AND lf.datafalta >= @di AND lf.datafalta < @df::date + 1 AND x.pk_disciplina = ANY(@d) AND (@rec OR NOT ttf.recuperada) GROUP BY 1, 2, 3",
                                       "t", idTurma, "di", dataInicio, "df", dataFim, "d", ids, "rec", incluirRecuperadas).Rows
                Dim k = RI(r, "fk_aluno") & "_" & RI(r, "pk_disciplina")
                ' Accumulates absence hours per "student_subject", for example 4 absences at 45
                ' minutes giving 3 h.
                faltas(k) = If(faltas.ContainsKey(k), faltas(k), 0) + RI(r, "n") * minutos(RI(r, "pk_ofertacurricular")) / 60
            Next
            ' Subject names come from the class's offers. Each row of this result yields one line
            ' per student in the loop below.
            Dim nomes = PQ(SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND d.pk_disciplina = ANY(@d) ORDER BY mc.ordem, d.nomeextenso", "t", idTurma, "d", ids)
            For Each a As DataRow In AlunosPauta(idTurma, False).Rows
                For Each d As DataRow In nomes.Rows
                    Dim idD = RI(d, "pk_disciplina")
                    Dim hd = If(dadas.ContainsKey(idD), dadas(idD), 0)
                    Dim k = RI(a, "fk_aluno") & "_" & idD
                    Dim hf = If(faltas.ContainsKey(k), faltas(k), 0)
                    ' Attended hours are given minus missed, never below 0, and Percentagem
                    ' applies the same clamp and the zero-hours guard.
                    dt.Rows.Add(RI(a, "fk_aluno"), RI(a, "numeroordemturma"), RS(a, "nome"), RS(d, "nomeextenso"), Math.Round(hd, 2), Math.Round(hf, 2), Math.Round(Math.Max(0, hd - hf), 2), Percentagem(hd, hf))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours taught in a class between two dates per teacher and subject (P006):
        ''' IDProfessor, Professor, NIF (with imprimirNIF), Disciplina, Tempos, Horas; work
        ''' placement (FCT) subjects only with imprimirFCT.
        ''' </summary>
        Public Function ImprimirRelacaoHorasLeccionadas(idTurma As Integer, dataInicio As Date, dataFim As Date, minutosTempo As Double, imprimirNIF As Boolean, imprimirFCT As Boolean,
                                                        porHoraInicioFim As Boolean) As DataTable
            Dim dt = NovaTabela("HorasLeccionadas", "IDProfessor:Int32", "Professor", "NIF", "Disciplina", "Tempos:Int32", "Horas:Double")
            ' The NIF is only selected with imprimirNIF; otherwise every row carries an empty
            ' string. Grouping by column 3 keeps the query valid in both cases.
            For Each r As DataRow In PQ("SELECT ps.fk_professor, coalesce(p.nome, '') AS professor, " & If(imprimirNIF, "coalesce(p.nif::text, '')", "''") & " AS nif, x.nomeextenso, " &
                                       "sum(coalesce(ps.numerotempos, 1)) AS tempos, sum(" & SqlHorasSumario & ") AS horas " & SqlSumarios &
                                       "WHERE ps.fk_turma = @t AND ps.datasumario >= @di AND ps.datasumario < @df::date + 1 AND (@fct OR coalesce(x.nomeextenso, '') NOT ILIKE '%FCT%') " &
                                       "GROUP BY ps.fk_professor, p.nome, 3, x.nomeextenso, x.ordem ORDER BY 2, x.ordem",
                                       "t", idTurma, "di", dataInicio, "df", dataFim, "fct", imprimirFCT, "hif", porHoraInicioFim, "min", minutosTempo).Rows
                ' One row per teacher and subject, ordered by teacher name and then subject order,
                ' with summed lesson times and hours.
                dt.Rows.Add(RI(r, "fk_professor"), RS(r, "professor"), RS(r, "nif"), RS(r, "nomeextenso"), RI(r, "tempos"), Math.Round(RD(r, "horas"), 2))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours taught in a class over the school year per teacher and subject and month
        ''' (P025): Professor, Disciplina, Set, Out, Nov, Dez, Jan, Fev, Mar, Abr, Mai, Jun, Jul, Ago, Total.
        ''' </summary>
        Public Function ImprimirRelacaoHorasDocentesAnual(idTurma As Integer, minutosTempo As Double, porHoraInicioFim As Boolean) As DataTable
            ' Months follow the school year from September to August, and each name is also a
            ' column name.
            Dim meses = {"Set", "Out", "Nov", "Dez", "Jan", "Fev", "Mar", "Abr", "Mai", "Jun", "Jul", "Ago"}
            Dim cols As New List(Of String) From {"Professor", "Disciplina"}
            cols.AddRange(meses.Select(Function(m) m & ":Double")) : cols.Add("Total:Double")
            Dim dt = NovaTabela("HorasDocentesAnual", cols.ToArray())
            ' One table row per "teacher#subject" key; later months of the same pair update that
            ' row in place.
            Dim linhas As New Dictionary(Of String, DataRow)
            ' No date filter is applied, so every lesson of the class counts. Rows come in teacher
            ' then subject order, which sets the order in which table rows are created.
            For Each r As DataRow In PQ("SELECT coalesce(p.nome, '') AS professor, x.nomeextenso, x.ordem, extract(month FROM ps.datasumario)::int AS mes, sum(" & SqlHorasSumario & ") AS horas " & SqlSumarios &
                                       "WHERE ps.fk_turma = @t GROUP BY 1, 2, 3, 4 ORDER BY 1, 3, 2", "t", idTurma, "hif", porHoraInicioFim, "min", minutosTempo).Rows
                Dim k = RS(r, "professor") & "#" & RS(r, "nomeextenso")
                If Not linhas.ContainsKey(k) Then
                    Dim nr = dt.NewRow()
                    nr("Professor") = RS(r, "professor") : nr("Disciplina") = RS(r, "nomeextenso")
                    For Each m In meses : nr(m) = 0.0 : Next
                    nr("Total") = 0.0
                    dt.Rows.Add(nr) : linhas(k) = nr
                End If
                Dim row = linhas(k)
                ' Maps a calendar month to its school-year column. September (9) gives (9 + 3) Mod
                ' 12 = 0 and "Set", January (1) gives 4 and "Jan", and August (8) gives 11 and
                ' "Ago".
                Dim col = meses((RI(r, "mes") + 3) Mod 12)
                ' The month cell and Total are rounded after each addition, as the stored values
                ' are read back as Double on the next row.
                row(col) = Math.Round(CDbl(row(col)) + RD(r, "horas"), 2)
                row("Total") = Math.Round(CDbl(row("Total")) + RD(r, "horas"), 2)
            Next
            Return dt
        End Function

    End Class

End Namespace
