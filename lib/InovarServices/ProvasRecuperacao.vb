Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Make-up exam seasons: their calendar (table calendarioepocarecuperacao) and the students' exams.</summary>
    Partial Public Class ProvasRecuperacaoService

        ''' <summary>
        ''' Shared SELECT for the students' exams, ending after its joins with a trailing space so
        ''' that callers can append further JOINs, a WHERE and an ORDER BY. Student, class and
        ''' course come in by LEFT JOIN, so an exam still appears when those rows are absent: name
        ''' becomes "", process number becomes 0, course name becomes "", and fk_turma and fk_curso
        ''' may be null. Subject and module are reached through the module line's distribution,
        ''' offer, curricular distribution and matrix, and these are inner joins.
        ''' </summary>
        Private Const SqlProvasAlunos As String =
            "SELECT p.pk_provarecuperacao, p.fk_epocarecuperacao, m.fk_aluno, m.fk_turma, lmm.pk_linhamatriculamodulo, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, " &
            "p.nota, p.data, coalesce(p.faltou, false) AS faltou, d.pk_disciplina, coalesce(d.nomeextenso, '') AS nomedisciplina, dm.fk_modulocurricular, t.anolectivo, t.fk_escola, t.fk_curso, coalesce(c.designacao, '') AS curso " &
            "FROM provarecuperacao p JOIN linhamatriculamodulo lmm ON lmm.pk_linhamatriculamodulo = p.fk_linhamatriculamodulo " &
            "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula " &
            "JOIN matricula m ON m.pk_matricula = lm.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN curso c ON c.pk_curso = t.fk_curso " &
            "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
            "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina "

        ''' <summary>
        ''' Appends whereOrder to SqlProvasAlunos, so it must start with JOIN or WHERE. nv carries
        ''' the name/value pairs the callers give for its parameters. Each row becomes one DTO. A
        ''' class name is fetched from TurmaService only the first time its key appears and is
        ''' reused afterwards. For example, 30 exams in 2 classes ask for 2 names.
        ''' </summary>
        Private Function ProvasAlunos(whereOrder As String, anoCurricular123 As Boolean, ParamArray nv() As Object) As List(Of DTOAlunosProvaRecuperacao)
            Dim ts As New TurmaService
            Dim nomes As New Dictionary(Of Integer, String)
            ' ToList runs the projection at once, while the nomes cache and the TurmaService
            ' instance are still in scope.
            Return PQ(SqlProvasAlunos & whereOrder, nv).Rows.Cast(Of DataRow)().Select(Function(r)
                Dim t = RI(r, "fk_turma")
                If Not nomes.ContainsKey(t) Then nomes(t) = ts.DaNomeDaTurma(t, anoCurricular123)
                Return New DTOAlunosProvaRecuperacao With {
                    .FK_Aluno = RI(r, "fk_aluno"), .FK_Turma = t, .FK_LinhaMatriculaModulo = RI(r, "pk_linhamatriculamodulo"), .Processo = RI(r, "numeroprocesso"),
                    .Nome = RS(r, "nome"), .Nota = RS(r, "nota"), .Data = RDN(r, "data"), .Turma = nomes(t), .FK_EpocaRecuperacao = RI(r, "fk_epocarecuperacao"),
                    .Faltou_Prova = RB(r, "faltou")}
            End Function).ToList()
        End Function

        ''' <summary>The courses with students in exams of the season: course key and name.</summary>
        Public Function GetListaCursosProvasRecuperacao(idEpoca As Integer) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            ' Wraps the shared SELECT as a subquery so DISTINCT applies to course key and name
            ' only. The outer filter drops the null fk_curso left by the LEFT JOINs on turma and
            ' curso. The result is sorted by course name.
            For Each r As DataRow In PQ("SELECT DISTINCT x.fk_curso, x.curso FROM (" & SqlProvasAlunos & "WHERE p.fk_epocarecuperacao = @e) x WHERE x.fk_curso IS NOT NULL ORDER BY 2", "e", idEpoca).Rows
                ' Setting by key keeps one entry per course; if one key came with two names, the
                ' later row would win.
                res(RI(r, "fk_curso")) = RS(r, "curso")
            Next
            Return res
        End Function

        ''' <summary>The days of the season's exam calendar, as short dates, in order.</summary>
        Public Function DAListaDatasCalendarioProvaRecuperacao(idEpoca As Integer) As List(Of String)
            ' The ::date cast drops the time, so two exams on the same day give one entry.
            ' ToShortDateString formats each day with the current culture.
            Return PQ("SELECT DISTINCT dataprova::date AS d FROM calendarioepocarecuperacao WHERE fk_epocarecuperacao = @e AND dataprova IS NOT NULL ORDER BY 1", "e", idEpoca).Rows.Cast(Of DataRow)() _
                .Select(Function(r) CDate(r("d")).ToShortDateString()).ToList()
        End Function

        ''' <summary>The exam hours of a day of the season's calendar ("" for exams with no hour).</summary>
        Public Function GetListaHorasCalendarioProvaRecuperacao(idEpoca As Integer, dia As String) As List(Of String)
            Dim d As Date
            ' The day is parsed with the current culture. Text that does not parse returns an
            ' empty list without querying.
            If Not Date.TryParse(dia, d) Then Return New List(Of String)
            ' coalesce turns a missing hour into "", so exams without an hour are listed and sort
            ' before the others.
            Return PQ("SELECT DISTINCT coalesce(horaprova, '') AS h FROM calendarioepocarecuperacao WHERE fk_epocarecuperacao = @e AND dataprova::date = @d ORDER BY 1", "e", idEpoca, "d", d.Date) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RS(r, "h")).ToList()
        End Function

        ''' <summary>The subjects with exams in the season's calendar (on the day and hour given, when given): key and name.</summary>
        Public Function DaListaDisciplinasCalendarioEpocaRecuperacao(idEpoca As Integer, Optional dia As String = "", Optional hora As String = Nothing) As Dictionary(Of Integer, String)
            Dim d As Date
            ' A Nothing or unparsable day leaves comDia False, so the day test below is switched
            ' off and every day is included.
            Dim comDia = Date.TryParse(If(dia, ""), d)
            Dim res As New Dictionary(Of Integer, String)
            ' When comDia is False, NOT @cd is true and the day comparison never matters. hora =
            ' Nothing disables the hour test, while hora = "" matches only exams with no hour. The
            ' ::text cast gives the parameter a type when it is null.
            For Each r As DataRow In PQ("SELECT DISTINCT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome FROM calendarioepocarecuperacao c JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina " &
                                       "WHERE c.fk_epocarecuperacao = @e AND (NOT @cd OR c.dataprova::date = @d) AND (@h::text IS NULL OR coalesce(c.horaprova, '') = @h) ORDER BY 2",
                                       "e", idEpoca, "cd", comDia, "d", If(comDia, d.Date, Date.Today), "h", hora).Rows
                ' Subjects are keyed by pk_disciplina, so a subject scheduled several times yields
                ' one entry.
                res(RI(r, "pk_disciplina")) = RS(r, "nome")
            Next
            Return res
        End Function

        ''' <summary>The calendar entry of a subject's module in the season; 0 when none.</summary>
        Public Function DAIDCalendarioProvaRecuperacao(idEpoca As Integer, idDisciplina As Integer, idModulo As Integer) As Integer
            ' ORDER BY 1 makes the lowest key win when several entries exist for the same season,
            ' subject and module.
            Return PInt("SELECT pk_calendarioepocarecuperacao FROM calendarioepocarecuperacao WHERE fk_epocarecuperacao = @e AND fk_disciplina = @d AND fk_modulo = @m ORDER BY 1 LIMIT 1",
                        "e", idEpoca, "d", idDisciplina, "m", idModulo)
        End Function

        ''' <summary>The teachers in charge of the exams of a day and hour (of one subject, when given).</summary>
        Public Function GetListaDocentesCalendarioEpocaRecuperacao(idEpoca As Integer, dia As Date, hora As String, idDisciplina As Integer) As Dictionary(Of Integer, String)
            Dim res As New Dictionary(Of Integer, String)
            ' A Nothing hour is compared as "", which matches exams with no hour. idDisciplina = 0
            ' turns off the subject filter, so all teachers of that day and hour are returned.
            For Each r As DataRow In PQ("SELECT DISTINCT p.pk_professor, coalesce(p.nome, '') AS nome FROM calendarioepocarecuperacao c JOIN professor p ON p.pk_professor = c.fk_professor " &
                                       "WHERE c.fk_epocarecuperacao = @e AND c.dataprova::date = @d AND coalesce(c.horaprova, '') = @h AND (@di = 0 OR c.fk_disciplina = @di) ORDER BY 2",
                                       "e", idEpoca, "d", dia.Date, "h", If(hora, ""), "di", idDisciplina).Rows
                ' Keyed by teacher, so a teacher supervising several exams in the slot appears
                ' once.
                res(RI(r, "pk_professor")) = RS(r, "nome")
            Next
            Return res
        End Function

        ''' <summary>The rooms of the exams of a day and hour (of one subject, when given).</summary>
        Public Function GetListaSalasCalendarioEpocaRecuperacao(idEpoca As Integer, dia As Date, hora As String, idDisciplina As Integer) As List(Of String)
            ' Same slot and subject rules as the teachers list. Exams with a null or empty room
            ' are left out, so the list may be empty even when exams exist.
            Return PQ("SELECT DISTINCT salaprova FROM calendarioepocarecuperacao WHERE fk_epocarecuperacao = @e AND dataprova::date = @d AND coalesce(horaprova, '') = @h " &
                      "AND (@di = 0 OR fk_disciplina = @di) AND coalesce(salaprova, '') <> '' ORDER BY 1", "e", idEpoca, "d", dia.Date, "h", If(hora, ""), "di", idDisciplina) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RS(r, "salaprova")).ToList()
        End Function

        ''' <summary>The teacher of a module's exam in the season's calendar; "" when none.</summary>
        Public Function GetNomeProfessorDaProva(idEpoca As Integer, idDisciplina As Integer, idModulo As Integer) As String
            Return PStr("SELECT p.nome FROM calendarioepocarecuperacao c JOIN professor p ON p.pk_professor = c.fk_professor WHERE c.fk_epocarecuperacao = @e AND c.fk_disciplina = @d AND c.fk_modulo = @m LIMIT 1",
                        "e", idEpoca, "d", idDisciplina, "m", idModulo)
        End Function

        ''' <summary>The students of the exams of the season in the subjects given (of one module when given), with their results.</summary>
        Public Function DaListaAlunosClassificacaoProvaRecuperacao(idEpoca As Integer, disciplinas As List(Of Integer), idModulo As Integer, anoCurricular123 As Boolean) As List(Of DTOAlunosProvaRecuperacao)
            ' The subject list is matched with ANY over an array parameter. idModulo = 0 keeps
            ' every module of those subjects. For example, disciplinas {5, 9} with idModulo 0
            ' returns all of that season's exams in subjects 5 and 9, ordered by student name.
            Return ProvasAlunos("WHERE p.fk_epocarecuperacao = @e AND d.pk_disciplina = ANY(@d) AND (@m = 0 OR dm.fk_modulocurricular = @m) ORDER BY i.nome", anoCurricular123,
                            "e", idEpoca, "d", PArr(disciplinas), "m", idModulo)
        End Function

        ''' <summary>The make-up exams of a subject's module in the school's seasons of the school year (every season), newest first.</summary>
        Public Function DaListaAlunosProvaRecuperacao(anoLectivo As Integer, idDisciplina As Integer, idModulo As Integer, idEscola As Integer) As List(Of DTOAlunosProvaRecuperacao)
            ' Joins the season to filter by school year. A season with no school (null fk_escola)
            ' counts for every school. Every season of the year is included, so one student may
            ' appear several times; within a name the newest exam comes first. Class names are
            ' fetched with anoCurricular123 = False.
            Return ProvasAlunos("JOIN epocarecuperacao e ON e.pk_epocarecuperacao = p.fk_epocarecuperacao WHERE e.anolectivo = @a AND (e.fk_escola = @s OR e.fk_escola IS NULL) " &
                            "AND d.pk_disciplina = @d AND dm.fk_modulocurricular = @m ORDER BY i.nome, p.data DESC", False,
                            "a", anoLectivo, "s", idEscola, "d", idDisciplina, "m", idModulo)
        End Function

        ''' <summary>The students with exams in the season, one entry each, by name.</summary>
        Public Function DaListaAlunosProvaRecuperacaoWeb(idEpoca As Integer) As List(Of DTOAlunosProvaRecuperacao)
            ' GroupBy keeps keys in order of first appearance, so the name order survives. Each
            ' student keeps the first row returned, and the remaining exams are dropped. For
            ' example, student 7 with exams in three subjects yields one DTO carrying the first
            ' exam's subject line, grade and date.
            Return ProvasAlunos("WHERE p.fk_epocarecuperacao = @e ORDER BY i.nome", False, "e", idEpoca).GroupBy(Function(x) x.FK_Aluno).Select(Function(g) g.First()).ToList()
        End Function

    End Class

    Partial Public Class ProfessorWebServise

        ''' <summary>The modules of a subject with exams in the season whose calendar gives the teacher (or which the teacher teaches in the school year).</summary>
        Public Function DaListaModulosExamesEpocaRecuperacaoDoProfessor(idProfessor As Integer, idDisciplina As Integer, anoLectivo As Integer, idEscola As Integer, idEpoca As Integer) As List(Of Integer)
            ' A calendar module qualifies when the calendar names the teacher, or when the teacher
            ' is linked through professorofertaturno to an offer of the same subject in a class of
            ' that school year. The class must belong to that school or to none. Either path can
            ' supply the module, and DISTINCT merges modules that qualify both ways.
            Return PInts("SELECT DISTINCT c.fk_modulo FROM calendarioepocarecuperacao c WHERE c.fk_epocarecuperacao = @e AND c.fk_disciplina = @d AND (c.fk_professor = @p " &
                         "OR EXISTS (SELECT 1 FROM professorofertaturno po JOIN ofertaturno ot ON ot.pk_ofertaturno = po.fk_ofertaturno JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                         "JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                         "JOIN turma t ON t.pk_turma = oc.fk_turma WHERE po.fk_professor = @p AND mc.fk_disciplina = @d AND t.anolectivo = @a AND (t.fk_escola = @s OR t.fk_escola IS NULL))) ORDER BY 1",
                         "e", idEpoca, "d", idDisciplina, "p", idProfessor, "a", anoLectivo, "s", idEscola)
        End Function

    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    Partial Public Class DTOAlunosProvaRecuperacao
        ''' <summary>
        ''' Season of the exam row, filled from provarecuperacao.fk_epocarecuperacao.
        ''' </summary>
        Public Property FK_EpocaRecuperacao As Integer
        ''' <summary>
        ''' True when the exam is marked as missed. A null faltou is read as false.
        ''' </summary>
        Public Property Faltou_Prova As Boolean
    End Class

End Namespace

Namespace InovarServices.GLOBAL_.DALDTOsProfissional

    ''' <summary>An exam of the make-up season's calendar: subject, module, day, hour, room, teacher.</summary>
    Partial Public Class DTOCalendarioEpocaRecuperacao
        Public Property PK_CalendarioEpocaRecuperacao As Integer
        Public Property FK_EpocaRecuperacao As Integer
        Public Property FK_Disciplina As Integer
        Public Property FK_Modulo As Integer
        ''' <summary>
        ''' Holds a short date in the current culture's format, or "" when the entry has no day.
        ''' </summary>
        Public Property Data_Prova As String = ""
        ''' <summary>
        ''' Hour as stored, or "" when none.
        ''' </summary>
        Public Property Hora_Prova As String = ""
        Public Property Sala_Prova As String = ""
        Public Property FK_Professor As Integer
    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    Partial Public Class ProfissionalProvasRecuperacaoService

        ''' <summary>The calendar of the season for the subjects given, by module (soComData: only exams with a day).</summary>
        Public Shared Function DaListaProvasRecuperacaoCalendarioPorDisciplina(idEpoca As Integer, disciplinas As List(Of Integer), soComData As Boolean) As List(Of InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao)
            ' Lists entries of the given subjects in the season. soComData = True drops entries
            ' with no day. modulocurricular is LEFT JOINed only for sorting, by module number and
            ' then code inside each subject, so an entry whose module row is missing is still
            ' returned. The final sort on fk_modulo breaks ties.
            Return PQ("SELECT c.pk_calendarioepocarecuperacao, c.fk_epocarecuperacao, c.fk_disciplina, c.fk_modulo, c.dataprova, c.horaprova, c.salaprova, c.fk_professor " &
                      "FROM calendarioepocarecuperacao c LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = c.fk_modulo " &
                      "WHERE c.fk_epocarecuperacao = @e AND c.fk_disciplina = ANY(@d) AND (NOT @s OR c.dataprova IS NOT NULL) ORDER BY c.fk_disciplina, mo.numero, mo.codigo, c.fk_modulo",
                      "e", idEpoca, "d", PArr(disciplinas), "s", soComData).Rows.Cast(Of DataRow)().Select(Function(r) New InovarServices.GLOBAL_.DALDTOsProfissional.DTOCalendarioEpocaRecuperacao With {
                          .PK_CalendarioEpocaRecuperacao = RI(r, "pk_calendarioepocarecuperacao"), .FK_EpocaRecuperacao = RI(r, "fk_epocarecuperacao"), .FK_Disciplina = RI(r, "fk_disciplina"),
                          .FK_Modulo = RI(r, "fk_modulo"), .Data_Prova = If(RDN(r, "dataprova").HasValue, RDN(r, "dataprova").Value.ToShortDateString(), ""),
                          .Hora_Prova = RS(r, "horaprova"), .Sala_Prova = RS(r, "salaprova"), .FK_Professor = RI(r, "fk_professor")}).ToList()
        End Function

    End Class

End Namespace
