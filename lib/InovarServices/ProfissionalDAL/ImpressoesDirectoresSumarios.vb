Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The student's individual record over the course: Tables(0) the subjects (NumeroDisciplina,
        ''' PK_Disciplina, Disciplina, Classificacao); then one table of modules per six subjects
        ''' (NumeroDisciplina, Disciplina, Modulo, Classificacao, Data, Ano); the last table the
        ''' placement and final project (Tipo, Descricao, Classificacao, Data).
        ''' </summary>
        Public Function ImprimirMapa078(idAluno As Integer, idTurma As Integer, idEscola As Integer, ordemNatural As Boolean, anoCurricular123 As Boolean, codigoMISI As String) As DataSet
            ' The class's sibling classes from the course lookup, with non-positive ids dropped;
            ' the given class is appended when the lookup leaves it out, so its own grades always
            ' count.
            Dim ds As New DataSet
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola).Where(Function(t) t > 0).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            ' One set of module-grade rows for this student across every class in the list, in the
            ' order chosen by ordemNatural, feeds both the subject table and the module tables
            ' below.
            Dim notas = NotasModulos(turmas, idAluno, ordemNatural)
            Dim disc = NovaTabela("Disciplinas", "NumeroDisciplina:Int32", "PK_Disciplina:Int32", "Disciplina", "Classificacao")
            ' Grouping keeps the order in which each subject first appears in the grade rows, so
            ' NumeroDisciplina follows that order, and a module table's NumeroDisciplina matches
            ' the same subject in Tables(0).
            Dim grupos = notas.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina")).ToList()
            For n = 1 To grupos.Count
                Dim g = grupos(n - 1)
                ' One row per subject, numbered from 1: the first row of the group supplies the
                ' name, and NotaFinalDisciplina turns all of the subject's module rows into its
                ' final grade.
                disc.Rows.Add(n, g.Key, RS(g.First(), "nomeextenso"), NotaFinalDisciplina(g))
            Next
            ds.Tables.Add(disc)
            ' One module table per six subjects, and at least one even when there are no subjects:
            ' 14 subjects give Ceiling(14 / 6) = 3 tables holding subjects 1–6, 7–12 and 13–14,
            ' while 0 subjects give one empty table.
            Dim paginas = Math.Max(1, CInt(Math.Ceiling(grupos.Count / 6.0)))
            For p = 0 To paginas - 1
                Dim t = NovaTabela("Modulos" & (p + 1), "NumeroDisciplina:Int32", "Disciplina", "Modulo", "Classificacao", "Data", "Ano")
                ' The range for page p is p*6 to p*6+5, capped at the last subject; with no
                ' subjects the upper bound is -1, so the loop does not run.
                For n = p * 6 To Math.Min(p * 6 + 5, grupos.Count - 1)
                    For Each r In grupos(n)
                        Dim d = RDN(r, "datanota")
                        ' Code and designation are joined with " - ", and trimming spaces and
                        ' dashes drops the separator when either part is empty, so code "M1" with
                        ' no designation gives "M1".
                        t.Rows.Add(n + 1, RS(r, "nomeextenso"), (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), RS(r, "nota"),
                                   If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), FCTService.AnoLectivoTexto(RI(r, "anolectivo")))
                    Next
                Next
                ' The module tables follow the subject table in page order, as Modulos1, Modulos2
                ' and so on, so the FCT/PAP table always comes last.
                ds.Tables.Add(t)
            Next
            Dim fim = NovaTabela("FCTPAP", "Tipo", "Descricao", "Classificacao", "Data")
            ' The FCT branch gives one row per FCT enrolment, with its placement companies joined
            ' by commas and the highest grade and date among its rows. UNION ALL then adds one row
            ' per PAP enrolment, and both branches are limited to the classes in the list, which
            ' are passed as an array.
            For Each r As DataRow In PQ("SELECT 'FCT' AS tipo, coalesce(string_agg(e.nome, ', '), '') AS descricao, max(f.nota) AS nota, max(f.dataclassificacao) AS data FROM matriculaalunofct f " &
                                       "LEFT JOIN alunofctestagio s ON s.fk_matriculaalunofct = f.pk_matriculaalunofct LEFT JOIN empresa e ON e.pk_empresa = s.fk_empresa " &
                                       "WHERE f.fk_aluno = @a AND f.fk_turma = ANY(@t) GROUP BY f.pk_matriculaalunofct " &
                                       "UNION ALL SELECT 'PAP', coalesce(p.projecto, ''), p.nota, p.datanota FROM matriculaalunopap p WHERE p.fk_aluno = @a AND p.fk_turma = ANY(@t)", "a", idAluno, "t", PArr(turmas)).Rows
                ' A missing date is printed as an empty string, not as a formatted default date.
                Dim d = RDN(r, "data")
                fim.Rows.Add(RS(r, "tipo"), RS(r, "descricao"), RS(r, "nota"), If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""))
            Next
            ds.Tables.Add(fim)
            Return ds
        End Function

        ''' <summary>
        ''' The student's individual record for the course director: Disciplina, PK_Disciplina,
        ''' ClassificacaoFinal, Modulos (codes with grades), of the subjects in the table given (all when none).
        ''' tipo is the number of curricular years covered.
        ''' </summary>
        Public Function ImprimirRegistoIndividual(idAluno As Integer, nome As String, processo As Integer, idTurma As Integer, idEscola As Integer, tipo As Integer, ordemNatural As Boolean,
                                                  anoCurricular123 As Boolean, codigoMISI As String, disciplinasImprimir As DataSet) As DataTable
            ' Processo and Nome are copied from the arguments into every row; nothing here reads
            ' them from the database.
            Dim dt = NovaTabela("RegistoIndividual", "Processo:Int32", "Nome", "PK_Disciplina:Int32", "Disciplina", "Componente", "ClassificacaoFinal", "Modulos")
            ' tipo limits how many of the course's classes are used, with 0 or less treated as 1.
            ' The given class is still appended when it is not among the first ones taken, so the
            ' list can hold tipo + 1 classes.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola).Where(Function(t) t > 0).Take(Math.Max(tipo, 1)).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            Dim filtro As List(Of Integer) = Nothing
            ' The filter is used only when the dataset has a first table with a PK_Disciplina
            ' column; without one, every subject is printed.
            If disciplinasImprimir IsNot Nothing AndAlso disciplinasImprimir.Tables.Count > 0 AndAlso disciplinasImprimir.Tables(0).Columns.Contains("PK_Disciplina") Then
                filtro = disciplinasImprimir.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "PK_Disciplina")).ToList()
            End If
            For Each g In NotasModulos(turmas, idAluno, ordemNatural).Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina"))
                ' An empty filter table also lets every subject through, because only a non-empty
                ' list excludes subjects.
                If filtro IsNot Nothing AndAlso filtro.Count > 0 AndAlso Not filtro.Contains(g.Key) Then Continue For
                ' Modulos joins each module as "code: grade", using the module number when the
                ' code is empty and separating entries with "; ", for example "M1: 14; 2: 12".
                dt.Rows.Add(processo, nome, g.Key, RS(g.First(), "nomeextenso"), RS(g.First(), "componente"), NotaFinalDisciplina(g),
                            String.Join("; ", g.Select(Function(r) (If(RS(r, "codigo") <> "", RS(r, "codigo"), CStr(RI(r, "numero"))) & ": " & RS(r, "nota")).Trim())))
            Next
            Return dt
        End Function

        ''' <summary>The exams of a day of the make-up season: Data, Hora, Sala, Disciplina, Modulo, Docente, Alunos (count), Turmas.</summary>
        Public Function ImprimirMapa083(idEpoca As Integer, dia As String, anoCurricular123 As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa083", "Data", "Hora", "Sala", "Disciplina", "Modulo", "Docente", "Alunos:Int32", "Turmas")
            ' The day arrives as text; when it cannot be read as a date, the empty table is
            ' returned without querying anything.
            Dim d = DataDeTexto(dia)
            If Not d.HasValue Then Return dt
            Dim ts As New TurmaService
            ' One row per exam of the season on that calendar day. Comparing on the ::date cast
            ' ignores the stored time, and rows are ordered by exam hour, then subject name.
            For Each r As DataRow In PQ("SELECT c.fk_disciplina, c.fk_modulo, coalesce(c.horaprova, '') AS hora, coalesce(c.salaprova, '') AS sala, coalesce(d.nomeextenso, '') AS disciplina, " &
                                       "coalesce(mo.codigo, '') || CASE WHEN coalesce(mo.designacao, '') <> '' THEN ' - ' || mo.designacao ELSE '' END AS modulo, coalesce(p.nome, '') AS docente " &
                                       "FROM calendarioepocarecuperacao c LEFT JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = c.fk_modulo " &
                                       "LEFT JOIN professor p ON p.pk_professor = c.fk_professor WHERE c.fk_epocarecuperacao = @e AND c.dataprova::date = @d ORDER BY c.horaprova, d.nomeextenso",
                                       "e", idEpoca, "d", d.Value.Date).Rows
                ' The students for each exam come from the make-up exams service, called once per
                ' exam row with the exam's subject and module; their count fills Alunos and their
                ' distinct classes fill Turmas.
                Dim alunos = New ProvasRecuperacaoService().DaListaAlunosClassificacaoProvaRecuperacao(idEpoca, New List(Of Integer) From {RI(r, "fk_disciplina")}, RI(r, "fk_modulo"), anoCurricular123)
                dt.Rows.Add(d.Value.ToString("dd-MM-yyyy"), RS(r, "hora"), RS(r, "sala"), RS(r, "disciplina"), RS(r, "modulo"), RS(r, "docente"), alunos.Count,
                            String.Join(", ", alunos.Select(Function(a) a.Turma).Distinct()))
            Next
            Return dt
        End Function

        ''' <summary>The class directors of the school's classes in the school year: Curso, Turma, DirectorTurma.</summary>
        Public Function ImprimirMapa086(idEscola As Integer, anoLectivo As Integer, anoCurricular123 As Boolean) As DataTable
            ' Shares Directores with ImprimirMapa106 and differs only in the turma column that
            ' names the professor and in the heading of the third column.
            Return Directores("fk_professordirectorturma", idEscola, anoLectivo, anoCurricular123, "DirectorTurma")
        End Function

        ''' <summary>The course directors of the school's classes in the school year: Curso, Turma, DirectorCurso.</summary>
        Public Function ImprimirMapa106(idEscola As Integer, anoLectivo As Integer, anoCurricular123 As Boolean) As DataTable
            Return Directores("fk_professordirectorcurso", idEscola, anoLectivo, anoCurricular123, "DirectorCurso")
        End Function

        ''' <summary>
        ''' Lists each class of the school year with its course and the professor referenced by the
        ''' given turma column. coluna is concatenated into the SQL, and the two callers shown pass
        ''' fixed column names.
        ''' </summary>
        Private Function Directores(coluna As String, idEscola As Integer, anoLectivo As Integer, anoCurricular123 As Boolean, nomeColuna As String) As DataTable
            ' The Email column is created but every row leaves it empty.
            Dim dt = NovaTabela("Directores", "Curso", "Turma", nomeColuna, "Email")
            Dim ts As New TurmaService
            ' Classes with no school are included alongside the school's own. They are sorted by
            ' course name, then curricular-year order, then class designation.
            For Each r As DataRow In PQ("SELECT t.pk_turma, coalesce(c.designacao, '') AS curso, coalesce(p.nome, '') AS director FROM turma t LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
                                       "LEFT JOIN professor p ON p.pk_professor = t." & coluna & " LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano " &
                                       "WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) ORDER BY c.designacao, a.ordem, t.designacao", "a", anoLectivo, "e", idEscola).Rows
                ' The printed class name comes from TurmaService, and anoCurricular123 is passed
                ' through, rather than from the designation column.
                dt.Rows.Add(RS(r, "curso"), ts.DaNomeDaTurma(RI(r, "pk_turma"), anoCurricular123), RS(r, "director"), "")
            Next
            Return dt
        End Function

        ''' <summary>The timetable's lessons of a class between two dates that have no summary: Data, DiaSemana, HoraInicio, HoraTermo, Turma, Disciplina, Professor, Sala.</summary>
        Public Function ImprimirMapa087(idTurma As Integer, dataInicio As Date, dataFim As Date, anoCurricular123 As Boolean) As DataTable
            ' The missing-summary rows come already shaped from HorariosService; only the class
            ' name is filled in afterwards.
            Dim dt = New HorariosService().DaSumariosFaltamPeloHorario(0, 0, idTurma, 0, dataInicio, dataFim, True, False)
            Dim nome = New TurmaService().DaNomeDaTurma(idTurma, anoCurricular123)
            ' Every row gets the same class name, so the returned table must have a Turma column;
            ' the DataRow indexer throws for an unknown column.
            For Each r As DataRow In dt.Rows
                r("Turma") = nome
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The training volume of a class between two dates, per subject and teacher: IDOfertaCurr,
        ''' Disciplina, Professor, NumHorasAnoLectivo, TemposAnoLectivo, TemposLeccionados, TemposEmFalta,
        ''' DataPrevistaConclusao (from the periods missing at the timetable's weekly periods; hours instead of periods when asked).
        ''' </summary>
        Public Function ImprimirMapa098(idTurma As Integer, valorTempo As Double, dataInicio As Date, dataFim As Date, emHoras As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa098", "IDOfertaCurr:Int32", "Disciplina", "Professor", "NumHorasAnoLectivo:Double", "TemposAnoLectivo:Double", "TemposLeccionados:Double", "TemposEmFalta:Double", "DataPrevistaConclusao")
            ' All lessons given to the class between the two dates, fetched once and then split
            ' per curricular offer below.
            Dim aulas = AulasDadas({idTurma}, 0, dataInicio, dataFim)
            Dim minutos = CursoService.MinutosDoTempo(valorTempo)
            For Each d As DataRow In New TurmaService().DaListaDisciplinasTurmaDataTable(idTurma, 1).Rows
                Dim oferta = CInt(d("PK_OfertaCurricular"))
                Dim horas = CDbl(d("CargaHoraria"))
                ' The subject's hours turned into periods, for example 50 hours with 50-minute
                ' periods giving 60 periods and with 45-minute periods giving 66.67.
                Dim tempos = Math.Round(horas * 60 / minutos, 2)
                Dim daOferta = aulas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "pk_ofertacurricular") = oferta).ToList()
                Dim porProf = daOferta.GroupBy(Function(r) RS(r, "professor")).ToList()
                ' A subject nobody has taught yet still gets one row, with no teacher, 0 given and
                ' the whole load missing.
                If porProf.Count = 0 Then
                    dt.Rows.Add(oferta, CStr(d("NomeExtenso")), "", horas, If(emHoras, horas, tempos), 0, If(emHoras, horas, tempos), "")
                    Continue For
                End If
                ' The total given across all teachers of the subject; the missing amount and
                ' expected end below depend on it, not on each teacher's share.
                Dim dadosTotal = daOferta.Sum(Function(r) If(emHoras, RD(r, "horas"), RI(r, "tempos")))
                ' the expected end: the periods still missing at the timetable's weekly periods of the subject, from the end date
                Dim porSemana = PInt("SELECT count(*) FROM horario h JOIN ofertaturno ot ON ot.pk_ofertaturno = h.fk_ofertaturno WHERE h.fk_turma = @t AND ot.fk_ofertacurricular = @o",
                                     "t", idTurma, "o", oferta)
                Dim primeiro = True
                For Each g In porProf
                    Dim dados = g.Sum(Function(r) If(emHoras, RD(r, "horas"), RI(r, "tempos")))
                    Dim previsto = If(emHoras, horas, tempos)
                    ' In hours mode the missing hours are turned into periods before being divided
                    ' by the weekly slots. For example, 10 hours missing with 50-minute periods
                    ' give 10 / 0.833 = 12 periods.
                    Dim emFalta = If(emHoras, (previsto - dadosTotal) / (CursoService.MinutosDoTempo(valorTempo) / 60), previsto - dadosTotal)
                    ' The expected end adds whole weeks after the end date: 20 periods missing at
                    ' 4 slots a week give Ceiling(5) = 5 weeks, so dataFim + 35 days. It is left
                    ' empty when the load is complete or the subject has no timetable slots.
                    Dim conclusao = If(dadosTotal >= previsto OrElse porSemana = 0, "", dataFim.Date.AddDays(7 * Math.Ceiling(emFalta / porSemana)).ToString("dd-MM-yyyy"))
                    ' the subject's totals count once: the other teachers' rows carry the offer as negative
                    dt.Rows.Add(If(primeiro, oferta, -oferta), CStr(d("NomeExtenso")), g.Key, horas, previsto, Math.Round(dados, 2), Math.Round(Math.Max(previsto - dadosTotal, 0), 2), conclusao)
                    ' Only the first teacher's row carries the positive offer id, so code that
                    ' sums totals can skip the negative ones.
                    primeiro = False
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' A meeting's minutes: a course-direction meeting (actasdireccaocurso) when a class is given, a
        ''' pedagogical-team meeting (equipapedagogicaacta) when idTurma is 0. With ordemTrabalhos, one row per
        ''' agenda item; otherwise one row for the minutes themselves (none when the minutes are missing).
        ''' Columns: Ponto, Descricao, NumeroPonto, DescricaoPonto (the item) and AssuntosDeliberacoes (the text
        ''' of the minutes: matters discussed and decisions).
        ''' </summary>
        Public Function ImprimirActas(idActa As Integer, ordemTrabalhos As Boolean, presencas As Boolean, deliberacoes As Boolean, anexos As Boolean, idTurma As Integer) As DataTable
            Dim dt = NovaTabela("OrdemTrabalhos", "Ponto:Int32", "Descricao", "NumeroPonto", "DescricaoPonto", "AssuntosDeliberacoes")
            ' A positive idTurma selects the course-direction table, and 0 or less selects the
            ' pedagogical-team table; the agenda query below makes the same choice.
            Dim acta = If(idTurma > 0,
                PQ("SELECT coalesce(acta, '') AS acta FROM actasdireccaocurso WHERE pk_actasdireccaocurso = @a", "a", idActa),
                PQ("SELECT coalesce(acta, '') AS acta FROM equipapedagogicaacta WHERE pk_equipapedagogicaacta = @a", "a", idActa))
            ' An unknown minutes id returns the empty table, whatever the flags say.
            If acta.Rows.Count = 0 Then Return dt
            Dim texto = RS(acta.Rows(0), "acta")
            If Not ordemTrabalhos Then
                ' Without the agenda there is a single row with Ponto 0, empty item fields and the
                ' full text.
                dt.Rows.Add(0, "", "", "", texto)
                Return dt
            End If
            ' Agenda items are ordered by number, with the primary key breaking ties; a missing
            ' number becomes 0.
            Dim pontos = If(idTurma > 0,
                PQ("SELECT coalesce(numero, 0) AS numero, coalesce(descricao, '') AS descricao FROM actasdireccaocursoordemtrabalhos WHERE fk_acta = @a " &
                   "ORDER BY numero, pk_actasdireccaocursoordemtrabalhos", "a", idActa),
                PQ("SELECT coalesce(numero, 0) AS numero, coalesce(descricao, '') AS descricao FROM equipapedagogicaactaordemtrabalhos WHERE fk_equipapedagogicaacta = @a " &
                   "ORDER BY numero, pk_equipapedagogicaactaordemtrabalhos", "a", idActa))
            For Each r As DataRow In pontos.Rows
                ' Each agenda row repeats the whole minutes text, and the number goes both into
                ' the Int32 Ponto column and, as text, into NumeroPonto.
                dt.Rows.Add(RI(r, "numero"), RS(r, "descricao"), CStr(RI(r, "numero")), RS(r, "descricao"), texto)
            Next
            Return dt
        End Function

        ''' <summary>The student cards of a class: Processo, Nome, Turma, Curso, DataNascimento, AnoLectivo, Validade, Foto.</summary>
        Public Function ImprimirCartaoEstudante(idTurma As Integer) As DataTable
            Dim dt = NovaTabela("CartaoEstudante", "Processo:Int32", "Nome", "Turma", "Curso", "DataNascimento", "AnoLectivo", "Validade")
            ' Foto is added on its own as a Byte() column after the other columns have been built
            ' from their specs.
            dt.Columns.Add("Foto", GetType(Byte()))
            Dim ts As New TurmaService
            Dim nomeTurma = ts.DaNomeDaTurma(idTurma, True)
            Dim curso = New CursoService().DaNomeCursoPelaTurma(idTurma)
            ' The class's school year sets both the AnoLectivo text and the card's validity.
            Dim ano = PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
            ' The photo is the student's first image, ordered by its first column. Students are
            ' listed by their number in the class, then by name.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, i.nascimento, " &
                                       "(SELECT im.imagem FROM imagem im WHERE im.fk_aluno = m.fk_aluno ORDER BY 1 LIMIT 1) AS foto " &
                                       "FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, i.nome", "t", idTurma).Rows
                Dim n = RDN(r, "nascimento")
                ' Validity ends on 31 August of the following year, so school year 2023 gives
                ' "31-08-2024"; a year of 0 or less leaves it empty.
                dt.Rows.Add(RI(r, "processo"), RS(r, "nome"), nomeTurma, curso, If(n.HasValue, n.Value.ToString("dd-MM-yyyy"), ""), FCTService.AnoLectivoTexto(ano),
                            If(ano > 0, "31-08-" & (ano + 1), ""), FotoBytes(r("foto")))
            Next
            Return dt
        End Function

        ''' <summary>The student's photo: bytes as stored, or a base64 text decoded (none when neither).</summary>
        Private Shared Function FotoBytes(v As Object) As Byte()
            ' Null and database nulls give no photo.
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            If TypeOf v Is Byte() Then Return DirectCast(v, Byte())
            Try
                ' Any other value is read as text and decoded as base64; text that is not valid
                ' base64 throws FormatException, which becomes no photo.
                Return Convert.FromBase64String(CStr(v))
            Catch ex As FormatException
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The lessons given by a teacher in the school year between two dates: IDProfessor,
        ''' Professor, Data, Turma, Disciplina, Tempos, Horas, AulasConjuntas (other summaries of the
        ''' same lesson), in periods or hours by start and end hour.
        ''' </summary>
        Public Function ImprimirMapa101(idProfessor As Integer, anoLectivo As Integer, dataDe As Date, dataAte As Date, valorTempo As Double, anoCurricular123 As Boolean, porHoraInicioFim As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa101", "IDProfessor:Int32", "Professor", "Data", "Turma", "Disciplina", "Tempos:Double", "Horas:Double", "AulasConjuntas:Int32")
            Dim ts As New TurmaService
            ' Hours per period, for example 50 minutes giving 0.833.
            Dim horasTempo = CursoService.MinutosDoTempo(valorTempo) / 60
            For Each r As DataRow In AulasDadas(New Integer() {}, idProfessor, dataDe, dataAte).Rows
                ' Hours come from the lesson's start and end when porHoraInicioFim is set;
                ' otherwise they are periods × hours per period, so 2 periods of 50 minutes give
                ' 1.67.
                Dim horas = If(porHoraInicioFim, RD(r, "horas"), RI(r, "tempos") * horasTempo)
                ' Tempos is always the period count, even when Horas is measured by start and end
                ' hour.
                dt.Rows.Add(RI(r, "fk_professor"), RS(r, "professor"), CDate(r("datasumario")).ToString("dd-MM-yyyy"), ts.DaNomeDaTurma(RI(r, "fk_turma"), anoCurricular123),
                            RS(r, "nomeextenso"), RI(r, "tempos"), Math.Round(horas, 2), RI(r, "conjuntas"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The lessons given to a class in each term of the school year, per subject and teacher:
        ''' Disciplina, Professor, Previstos, Periodo1, Periodo2, Periodo3, Total, Percentagem.
        ''' </summary>
        Public Function ImprimirMapa102(idEscola As Integer, idTurma As Integer, anoLectivo As Integer, valorTempo As Double, porHoraInicioFim As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa102", "Disciplina", "Professor", "Previstos:Double", "Periodo1:Double", "Periodo2:Double", "Periodo3:Double", "Total:Double", "Percentagem:Double")
            ' Term dates arrive in pairs: index k*2 is the start and k*2+1 the end of term k + 1.
            Dim periodos = New AnoLectivoService().GetDatasPeriodos(anoLectivo)
            ' Every lesson of the class, with no date range; terms are applied per lesson below.
            Dim aulas = AulasDadas({idTurma}, 0, Nothing, Nothing)
            Dim minutos = CursoService.MinutosDoTempo(valorTempo)
            For Each d As DataRow In New TurmaService().DaListaDisciplinasTurmaDataTable(idTurma, 1).Rows
                Dim oferta = CInt(d("PK_OfertaCurricular"))
                ' Planned load in hours by start and end hour, otherwise in periods at the given
                ' lesson length.
                Dim previstos = If(porHoraInicioFim, CDbl(d("CargaHoraria")), Math.Round(CDbl(d("CargaHoraria")) * 60 / minutos, 2))
                For Each g In aulas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "pk_ofertacurricular") = oferta).GroupBy(Function(r) RS(r, "professor"))
                    Dim p(2) As Double
                    For Each r In g
                        Dim data = CDate(r("datasumario")).Date
                        Dim v = If(porHoraInicioFim, RD(r, "horas"), RI(r, "tempos"))
                        For k = 0 To 2
                            Dim i = periodos(k * 2), f = periodos(k * 2 + 1)
                            ' A term with an unset start or end (Nothing, the default Date) counts
                            ' nothing. A lesson outside all three terms is added to none, so Total
                            ' can fall short of every lesson given.
                            If i <> Nothing AndAlso f <> Nothing AndAlso data >= i.Date AndAlso data <= f.Date Then p(k) += v
                        Next
                    Next
                    Dim total = p.Sum()
                    ' Percentagem is Total over Previstos, so 45 of 60 planned gives 75, and it is
                    ' 0 when nothing is planned so no division by zero happens.
                    dt.Rows.Add(CStr(d("NomeExtenso")), g.Key, previstos, Math.Round(p(0), 2), Math.Round(p(1), 2), Math.Round(p(2), 2), Math.Round(total, 2),
                                If(previstos > 0, Math.Round(total * 100 / previstos, 2), 0))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The lessons given to a class per subject and teacher (between two dates when given):
        ''' Disciplina, Professor, Previstos, Dados, EmFalta, Percentagem.
        ''' </summary>
        Public Function ImprimirMapa103(idEscola As Integer, idTurma As Integer, dataInicio As String, dataFim As String, anoLectivo As Integer, valorTempo As Double, porHoraInicioFim As Boolean) As DataTable
            Dim dt = NovaTabela("Mapa103", "Disciplina", "Professor", "Previstos:Double", "Dados:Double", "EmFalta:Double", "Percentagem:Double")
            ' Text dates are parsed first, so unreadable dates are passed on to AulasDadas as
            ' Nothing.
            Dim aulas = AulasDadas({idTurma}, 0, DataDeTexto(dataInicio), DataDeTexto(dataFim))
            Dim minutos = CursoService.MinutosDoTempo(valorTempo)
            For Each d As DataRow In New TurmaService().DaListaDisciplinasTurmaDataTable(idTurma, 1).Rows
                Dim oferta = CInt(d("PK_OfertaCurricular"))
                Dim previstos = If(porHoraInicioFim, CDbl(d("CargaHoraria")), Math.Round(CDbl(d("CargaHoraria")) * 60 / minutos, 2))
                Dim daOferta = aulas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "pk_ofertacurricular") = oferta).ToList()
                ' One row per subject, not per teacher: the distinct non-empty teacher names are
                ' joined with "; ".
                Dim profs = String.Join("; ", daOferta.Select(Function(r) RS(r, "professor")).Where(Function(x) x <> "").Distinct())
                Dim dados = Math.Round(daOferta.Sum(Function(r) If(porHoraInicioFim, RD(r, "horas"), RI(r, "tempos"))), 2)
                ' EmFalta never goes below 0, even when more was given than planned.
                dt.Rows.Add(CStr(d("NomeExtenso")), profs, previstos, dados, Math.Round(Math.Max(previstos - dados, 0), 2), If(previstos > 0, Math.Round(dados * 100 / previstos, 2), 0))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The attendance of the students of a class per month of the school year (September to
        ''' August; a month with a negative key is left out): Numero, Nome, Dias1..12, Tempos1..12
        ''' (days and periods present), and the class totals in every row: TDias1..12, TTempos1..12, TTDias, TTHoras.
        ''' </summary>
        Public Function ImprimirMapa104(idTurma As Integer, anoLectivo As Integer, meses As Dictionary(Of Integer, String), valorTempo As Double) As DataTable
            Dim cols As New List(Of String) From {"Numero:Int32", "Nome"}
            ' Columns Dias1/Tempos1 to Dias12/Tempos12 are months in school-year order, followed
            ' by the matching class totals TDias/TTempos.
            For f = 1 To 12 : cols.Add("Dias" & f & ":Int32") : cols.Add("Tempos" & f & ":Double") : Next
            For f = 1 To 12 : cols.Add("TDias" & f & ":Int32") : cols.Add("TTempos" & f & ":Double") : Next
            cols.Add("TTDias:Int32") : cols.Add("TTHoras:Double")
            Dim dt = NovaTabela("Mapa104", cols.ToArray())
            ' An empty or missing month dictionary includes every month.
            Dim chaves = If(meses, New Dictionary(Of Integer, String)).Keys.ToList()
            ' lessons of the class per day, and each student's absences per day
            Dim aulas = PQ("SELECT datasumario::date AS d, sum(coalesce(numerotempos, 1)) AS tempos FROM professorsumario WHERE fk_turma = @t GROUP BY 1", "t", idTurma)
            ' Each student's absence entries per day, counted as periods.
            Dim faltas = PQ("SELECT m.fk_aluno, f.datafalta::date AS d, count(*) AS tempos FROM linhamatriculafalta f JOIN tempotipofalta tf ON tf.fk_linhamatriculafalta = f.pk_linhamatriculafalta " &
                            "JOIN linhamatricula lm ON lm.pk_linhamatricula = f.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula WHERE m.fk_turma = @t GROUP BY 1, 2", "t", idTurma)
            ' The arrays have indexes 0 to 12, index 0 stays 0, so Sum() over them gives the total
            ' of the twelve months.
            Dim tDias(12) As Integer, tTempos(12) As Double
            For Each a As DataRow In AlunosOrdenados(idTurma, False, False).Rows
                Dim row = dt.NewRow()
                row("Numero") = RI(a, "numeroordemturma") : row("Nome") = RS(a, "nome")
                Dim idA = RI(a, "fk_aluno")
                For f = 1 To 12
                    ' The column number becomes a calendar month starting in September: f = 1
                    ' gives 9, f = 4 gives 12, f = 5 gives 1 and f = 12 gives 8.
                    Dim mes = ((f + 7) Mod 12) + 1
                    ' September to December belong to anoLectivo and January to August to the
                    ' following year.
                    Dim ano = If(mes >= 9, anoLectivo, anoLectivo + 1)
                    Dim incluido = chaves.Count = 0 OrElse chaves.Contains(mes)
                    Dim dias = 0, tempos As Double = 0
                    If incluido Then
                        For Each l As DataRow In aulas.Rows
                            Dim d = CDate(l("d"))
                            If d.Month <> mes OrElse d.Year <> ano Then Continue For
                            ' The student's absence periods on that same day are summed across
                            ' every row of the absence table, once per lesson day.
                            Dim falta = faltas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA AndAlso CDate(x("d")) = d).Sum(Function(x) RI(x, "tempos"))
                            Dim presentes = RI(l, "tempos") - falta
                            ' A day counts as attended only when at least one of its periods was
                            ' not missed, and both the day and the attended periods are added
                            ' inside the If.
                            If presentes > 0 Then dias += 1 : tempos += presentes
                        Next
                    End If
                    row("Dias" & f) = dias : row("Tempos" & f) = tempos
                    tDias(f) += dias : tTempos(f) += tempos
                Next
                ' The class totals are only known after the last student, so they are written in a
                ' second pass.
                dt.Rows.Add(row)
            Next
            ' Hours per period turn the year's attended periods into TTHoras.
            Dim horasTempo = CursoService.MinutosDoTempo(valorTempo) / 60
            For Each r As DataRow In dt.Rows
                For f = 1 To 12 : r("TDias" & f) = tDias(f) : r("TTempos" & f) = tTempos(f) : Next
                ' Every row carries the same class totals, so a report can read them from any row.
                r("TTDias") = tDias.Sum() : r("TTHoras") = Math.Round(tTempos.Sum() * horasTempo, 2)
            Next
            Return dt
        End Function

    End Class

End Namespace
