Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs.ProvasEquivFreq

    ''' <summary>A subject in which students sit equivalence-to-attendance exams (provas de equivalência à frequência).</summary>
    Partial Public Class DTODisciplinaProvaEquiv
        ''' <summary>
        ''' The subject's key, also used as the dictionary key by DaDisciplinasOficiaisDoNivel.
        ''' </summary>
        Public Property FK_Disciplina As Integer
        Public Property Disciplina As String = ""
        Public Property Abreviatura As String = ""
        ''' <summary>
        ''' The three flags are true when any inscription of the subject at that level, year and
        ''' programme has that kind of exam.
        ''' </summary>
        Public Property TemProvaEscrita As Boolean
        Public Property TemProvaOral As Boolean
        Public Property TemProvaPratica As Boolean
    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.ProvasEquivFreq

    ''' <summary>The equivalence-to-attendance exams: inscriptions (inscricaoprovaequivfreq) per student, subject, year and phase.</summary>
    Partial Public Class ProvasEquivFreqService

        ''' <summary>
        ''' The subjects with exams at a level in a school year (those of the SDT programme
        ''' when provFreqProgramaSDT), by subject key.
        ''' </summary>
        Public Shared Function DaDisciplinasOficiaisDoNivel(nivel As NivelEnsino, anoLectivo As Integer, provFreqProgramaSDT As Boolean) As Dictionary(Of Integer, DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv)
            Dim d As New Dictionary(Of Integer, DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv)
            ' A null written-exam flag counts as true and null oral or practical flags as false,
            ' and bool_or makes a single inscription with the flag enough. The abbreviation falls
            ' back to the full name when the short name is empty or null. A null programme flag
            ' counts as not SDT. The rows are ordered by the smallest ordem of each subject, null
            ' as 0, then by name.
            For Each r As DataRow In QA("SELECT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS abrev, " &
                                          "bool_or(coalesce(i.provaescrita, true)) AS pe, bool_or(coalesce(i.provaoral, false)) AS po, bool_or(coalesce(i.provapratica, false)) AS pp " &
                                          "FROM inscricaoprovaequivfreq i JOIN disciplina d ON d.pk_disciplina = i.fk_disciplina " &
                                          "WHERE i.fk_nivelensino = @n AND i.anolectivo = @a AND coalesce(i.programasdt, false) = @s " &
                                          "GROUP BY d.pk_disciplina, d.nomeextenso, d.nomereduzido ORDER BY min(coalesce(i.ordem, 0)), 2",
                                          "n", CInt(nivel), "a", anoLectivo, "s", provFreqProgramaSDT).Rows
                ' Grouping by the subject key gives one row per key, so no entry is overwritten.
                Dim id = Db.I(r, "pk_disciplina")
                d(id) = New DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv With {.FK_Disciplina = id, .Disciplina = Db.Str(r, "nome"), .Abreviatura = Db.Str(r, "abrev"),
                    .TemProvaEscrita = Db.B(r, "pe"), .TemProvaOral = Db.B(r, "po"), .TemProvaPratica = Db.B(r, "pp")}
            Next
            Return d
        End Function

        ''' <summary>The classes (key and "year class" name) with students inscribed at a level in a phase of the year.</summary>
        Public Shared Function DaListaTurmasComAlunosInscritosNaFase(nivel As NivelEnsino, anoLectivo As Integer, fase As Integer) As List(Of KeyValuePair(Of Integer, String))
            ' DISTINCT on key and name gives each class once, and its name is the year's short
            ' class name (or the year's designation when that is empty), a space and the class's
            ' name, trimmed, so a missing part leaves no stray space. The list is sorted by that
            ' name.
            Return QA("SELECT DISTINCT t.pk_turma, trim(coalesce(nullif(a.nomeabreviadoparaturma, ''), a.designacao, '') || ' ' || coalesce(t.designacao, '')) AS nome " &
                        "FROM inscricaoprovaequivfreq i JOIN turma t ON t.pk_turma = i.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                        "WHERE i.fk_nivelensino = @n AND i.anolectivo = @a AND i.fase = @f ORDER BY 2", "n", CInt(nivel), "a", anoLectivo, "f", fase) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New KeyValuePair(Of Integer, String)(Db.I(r, "pk_turma"), Db.Str(r, "nome"))).ToList()
        End Function

        ''' <summary>The subjects of information and communication technologies (TIC).</summary>
        Public Shared Function GetIdsDisciplinaTIC() As List(Of Integer)
            ' TIC is matched by a trimmed, case-insensitive short name equal to TIC, or by a full
            ' name beginning "Tecnologias da Informa" in any letter case.
            Return Db.Ints("SELECT pk_disciplina FROM disciplina WHERE upper(trim(coalesce(nomereduzido, ''))) = 'TIC' OR nomeextenso ILIKE 'Tecnologias da Informa%'")
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>Sheet of the equivalence-to-attendance exams of a phase (EB031E).</summary>
    Partial Public Class EB031E

        ''' <summary>
        ''' Per class, one row per inscribed student: Numero, NomeAluno, then PEn, POn, PPn
        ''' (written, oral, practical exams), CFn (final grade) and Fn ("F" when absent) for
        ''' each subject n of the dictionary; LegendaNotas and Alineas.
        ''' </summary>
        Public Function Listar(disciplinas As Dictionary(Of Integer, DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv), pksTurma As IEnumerable(Of Integer), nivel As NivelEnsino,
                               fase As Integer, anoLectivo As Integer, idEscola As Integer, formatoNome As FormatoNomeAluno) As Dictionary(Of Integer, DataTable)
            ' Each class key gets one table; a key repeated in pksTurma replaces the earlier table
            ' with an identical one.
            Dim res As New Dictionary(Of Integer, DataTable)
            ' A subject's column number n is its 1-based position among the dictionary keys, so
            ' with three subjects the first one fills PE1 to F1 and the table has 15 subject
            ' columns.
            Dim ids = disciplinas.Keys.ToList()
            For Each pkTurma In pksTurma
                Dim dt As New DataTable("EB031E")
                dt.Columns.Add("PK_Aluno", GetType(Integer)) : dt.Columns.Add("Numero", GetType(Integer)) : dt.Columns.Add("NomeAluno", GetType(String))
                ' Each subject gets five columns, built in the same order for every class, so all
                ' tables share one layout.
                For n = 1 To ids.Count
                    For Each c In {"PE", "PO", "PP", "CF", "F"}
                        dt.Columns.Add(c & n, GetType(String))
                    Next
                Next
                dt.Columns.Add("LegendaNotas", GetType(String)) : dt.Columns.Add("Alineas", GetType(String))
                ' The number falls back from the inscription to the enrolment's class number, then
                ' to 0, and rows arrive by number then name. Filtering by ANY(@d) keeps only
                ' dictionary subjects, so the IndexOf below always finds the subject and n is
                ' never 0.
                Dim insc = QA("SELECT i.fk_aluno, i.fk_disciplina, coalesce(i.numero, m.numeroordemturma, 0) AS numero, coalesce(a.nome, '') AS nome, " &
                                "coalesce(i.pe, '') AS pe, coalesce(i.po, '') AS po, coalesce(i.pp, '') AS pp, coalesce(i.cf, '') AS cf, coalesce(i.faltou, false) AS faltou " &
                                "FROM inscricaoprovaequivfreq i LEFT JOIN identaluno a ON a.pk_identaluno = i.fk_aluno LEFT JOIN matricula m ON m.pk_matricula = i.fk_matricula " &
                                "WHERE i.fk_turma = @t AND i.fk_nivelensino = @n AND i.anolectivo = @a AND i.fase = @f AND i.fk_disciplina = ANY(@d) ORDER BY 3, 4",
                                "t", pkTurma, "n", CInt(nivel), "a", anoLectivo, "f", fase, "d", ids.ToArray())
                ' The legend is computed once per class and copied into every row.
                Dim legenda = PautaTurma.LegendaNotas(pkTurma)
                ' A student with several subjects still gets one row; the first inscription read
                ' gives the number and name, and later ones only fill their subject's columns.
                Dim linhas As New Dictionary(Of Integer, DataRow)
                For Each r As DataRow In insc.Rows
                    Dim al = Db.I(r, "fk_aluno")
                    If Not linhas.ContainsKey(al) Then
                        Dim nr = dt.NewRow()
                        nr("PK_Aluno") = al : nr("Numero") = Db.I(r, "numero") : nr("NomeAluno") = PautaTurma.NomeAluno(Db.Str(r, "nome"), formatoNome)
                        nr("LegendaNotas") = legenda : nr("Alineas") = ""
                        dt.Rows.Add(nr) : linhas(al) = nr
                    End If
                    Dim row = linhas(al)
                    Dim n = ids.IndexOf(Db.I(r, "fk_disciplina")) + 1
                    row("PE" & n) = Db.Str(r, "pe") : row("PO" & n) = Db.Str(r, "po") : row("PP" & n) = Db.Str(r, "pp")
                    ' F is "F" only when the inscription marks the student absent; otherwise it is
                    ' empty.
                    row("CF" & n) = Db.Str(r, "cf") : row("F" & n) = If(Db.B(r, "faltou"), "F", "")
                Next
                ' A class with no inscriptions still gets a table, with all columns and no rows.
                res(pkTurma) = dt
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The final sheet with the exams of a class: the grade sheet of the 3rd term (Nn the
        ''' term's grade, Disc n as well), PFn the final exam grade (provaexame) and CFn the
        ''' final classification; only 4th-level subjects (matriz avaliacaoquartonivel) when apenas4nivel.
        ''' </summary>
        Public Function ImprimirMapa031ExNotasExames(pkTurma As Integer, lDisciplinas As IEnumerable, numPautaTurmaProcesso As Boolean, anoLectivo As Integer,
                                                     ordenarAlfabeticamente As Boolean, trancado As Boolean, acores As Boolean, apenas4nivel As Boolean,
                                                     formatoNome As FormatoNomeAluno, listaDatasPeriodos As List(Of Date)) As DataTable
            ' Works out the 3rd term's start, end and latest situation date from
            ' listaDatasPeriodos; these bound the grade sheet below.
            Dim d = Impressao.Helper.BuildDatasPeriodos(3, listaDatasPeriodos, False)
            Dim discs = FiltraQuartoNivel(pkTurma, lDisciplinas, apenas4nivel)
            ' The grade sheet is built without CF and with the filtered subjects, so the exam
            ' columns below line up with the same subject list.
            Dim dt = Impressao.PautaTurma.Pauta(New Impressao.PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = 3, .Inicio = d.DataInicio, .Termo = d.DataTermo, .DataMax = d.DataMaxSituacaoEF,
                                             .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .Trancado = trancado, .FormatoNome = formatoNome, .ComCF = False}, discs)
            ' The n-th entry of this list is paired with the sheet's columns Disc n, N n, PF n and
            ' CF n.
            Dim lst = Impressao.PautaTurma.Disciplinas(discs)
            For n = 1 To lst.Count
                dt.Columns.Add("N" & n, GetType(String)) : dt.Columns.Add("PF" & n, GetType(String))
            Next
            ' All exam rows for the class's enrolments in the year are read once, for every
            ' subject, and matched to cells in memory.
            Dim exames = QA("SELECT p.fk_matricula, p.fk_disciplina, coalesce(p.nota, '') AS nota, coalesce(p.cf, '') AS cf FROM provaexame p JOIN matricula m ON m.pk_matricula = p.fk_matricula " &
                              "WHERE m.fk_turma = @t AND p.anolectivo = @a", "t", pkTurma, "a", anoLectivo)
            For Each r As DataRow In dt.Rows
                For n = 1 To lst.Count
                    r("N" & n) = r("Disc" & n)
                    Dim mat = CInt(r("PK_Matricula")), disc = lst(n - 1).Id
                    Dim ex = exames.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.I(x, "fk_matricula") = mat AndAlso Db.I(x, "fk_disciplina") = disc)
                    r("PF" & n) = If(ex Is Nothing, "", Db.Str(ex, "nota"))
                    ' The final grade comes from the exam when it has a non-empty cf, otherwise it
                    ' is the term grade: term grade "3" with no exam gives CF "3", and an exam
                    ' with cf "4" gives "4".
                    r("CF" & n) = If(ex Is Nothing OrElse Db.Str(ex, "cf") = "", r("Disc" & n), Db.Str(ex, "cf"))
                Next
            Next
            Return dt
        End Function

        ''' <summary>The sheet of the 3rd term with the absences (FJn, FIn, FTn) from dataInicio to dataTermo.</summary>
        Public Function ImprimirMapa031ExFaltas(pkTurma As Integer, dataInicioPeriodo As Date, dataInicio As Date, dataTermo As Date, lDisciplinas As IEnumerable,
                                                numPautaTurmaProcesso As Boolean, anoLectivo As Integer, ordenarAlfabeticamente As Boolean, trancado As Boolean,
                                                acores As Boolean, apenas4nivel As Boolean, formatoNome As FormatoNomeAluno) As DataTable
            ' Unlike the exam sheet, this one keeps CF and uses dataTermo as the latest situation
            ' date.
            Return Impressao.PautaTurma.Pauta(New Impressao.PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = 3, .Inicio = dataInicio, .Termo = dataTermo, .DataMax = dataTermo,
                                           .NumProcesso = numPautaTurmaProcesso, .Alfabetica = ordenarAlfabeticamente, .Trancado = trancado, .FormatoNome = formatoNome, .ComCF = True},
                                           FiltraQuartoNivel(pkTurma, lDisciplinas, apenas4nivel))
        End Function

        ''' <summary>
        ''' The equivalence-exam grades of the students of a class in a phase, for the class's
        ''' subjects: Nn (3rd-term grade), PFn (exam's final grade) and CFn.
        ''' </summary>
        Public Function ImprimirMapa031ExProvasEquivalenciaFrequencia(pkTurma As Integer, lDisciplinas As IEnumerable, ordenarAlfabeticamente As Boolean, acores As Boolean,
                                                                      anoLectivo As Integer, idEscola As Integer, fase As Integer, formatoNome As FormatoNomeAluno) As DataTable
            ' Moment 0 leaves the term grade to the 3rd term alone.
            Return ProvasDaFase(pkTurma, lDisciplinas, ordenarAlfabeticamente, anoLectivo, fase, formatoNome, 3, 0)
        End Function

        ''' <summary>As ImprimirMapa031ExProvasEquivalenciaFrequencia, with the term grade of the class's last semester.</summary>
        Public Function ImprimirMapa031ExProvasEquivalenciaFrequenciaSemestres(pkTurma As Integer, lDisciplinas As IEnumerable, ordenarAlfabeticamente As Boolean, acores As Boolean,
                                                                               anoLectivo As Integer, idEscola As Integer, fase As Integer, formatoNome As FormatoNomeAluno) As DataTable
            ' Picks the latest-starting non-interim period of an available organisation for the
            ' class's school year, and passes it as the moment whose grades fill the sheet.
            Dim ultimo = Db.Int("SELECT op.pk_organizacaoperiodo FROM turma t JOIN organizacao o ON o.anoletivo = t.anolectivo AND o.disponivel " &
                                "JOIN organizacaoperiodo op ON op.fk_organizacao = o.pk_organizacao AND NOT op.intercalar WHERE t.pk_turma = @t ORDER BY op.inicio DESC LIMIT 1", "t", pkTurma)
            Return ProvasDaFase(pkTurma, lDisciplinas, ordenarAlfabeticamente, anoLectivo, fase, formatoNome, 3, ultimo)
        End Function

        Private Function ProvasDaFase(pkTurma As Integer, lDisciplinas As IEnumerable, alfabetica As Boolean, anoLectivo As Integer, fase As Integer, formatoNome As FormatoNomeAluno,
                                      periodo As Integer, idMomento As Integer) As DataTable
            ' The sheet is built for the period and moment given; the N and PF columns are added
            ' to it next.
            Dim dt = Impressao.PautaTurma.Pauta(New Impressao.PautaTurma.Opcoes With {.PkTurma = pkTurma, .Periodo = periodo, .IdMomento = idMomento, .Alfabetica = alfabetica, .FormatoNome = formatoNome}, lDisciplinas)
            Dim lst = Impressao.PautaTurma.Disciplinas(lDisciplinas)
            For n = 1 To lst.Count
                dt.Columns.Add("N" & n, GetType(String)) : dt.Columns.Add("PF" & n, GetType(String))
            Next
            Dim insc = QA("SELECT i.fk_matricula, i.fk_aluno, i.fk_disciplina, coalesce(i.pe, '') AS pe, coalesce(i.cf, '') AS cf, coalesce(i.faltou, false) AS faltou " &
                            "FROM inscricaoprovaequivfreq i WHERE i.fk_turma = @t AND i.anolectivo = @a AND i.fase = @f", "t", pkTurma, "a", anoLectivo, "f", fase)
            ' The rows are copied to a list first, because removing rows from dt.Rows while
            ' enumerating it directly would throw.
            For Each r As DataRow In dt.Rows.Cast(Of DataRow)().ToList()
                Dim al = CInt(r("PK_Aluno"))
                Dim doAluno = insc.Rows.Cast(Of DataRow)().Where(Function(x) Db.I(x, "fk_aluno") = al).ToList()
                ' Students with no inscription in this phase are removed from the sheet.
                If doAluno.Count = 0 Then
                    dt.Rows.Remove(r)
                    Continue For
                End If
                For n = 1 To lst.Count
                    Dim disc = lst(n - 1).Id
                    Dim p = doAluno.FirstOrDefault(Function(x) Db.I(x, "fk_disciplina") = disc)
                    r("N" & n) = r("Disc" & n)
                    ' PF is "F" for an absent student and otherwise the written-exam grade; a
                    ' subject the student is not inscribed in leaves PF and CF empty, with no
                    ' fallback to the term grade.
                    r("PF" & n) = If(p Is Nothing, "", If(Db.B(p, "faltou"), "F", Db.Str(p, "pe")))
                    r("CF" & n) = If(p Is Nothing, "", Db.Str(p, "cf"))
                Next
            Next
            Return dt
        End Function

        ''' <summary>The subjects of the list, only those evaluated on the four-level scale in the class when apenas4nivel.</summary>
        Private Function FiltraQuartoNivel(pkTurma As Integer, lDisciplinas As IEnumerable, apenas4nivel As Boolean) As IEnumerable
            ' When apenas4nivel is False, the list is returned as given.
            If Not apenas4nivel Then Return lDisciplinas
            ' Reads the subjects the class's curricular offers mark as evaluated on the four-level
            ' scale; a null flag counts as false.
            Dim quarto = Db.Ints("SELECT mc.fk_disciplina FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                 "WHERE oc.fk_turma = @t AND coalesce(mc.avaliacaoquartonivel, false)", "t", pkTurma)
            Dim l As New List(Of Object)
            For Each o In lDisciplinas
                ' Each item is resolved on its own to read its subject key; items that do not
                ' resolve to exactly one subject are dropped, and the rest keep their order.
                Dim d = Impressao.PautaTurma.Disciplinas({o})
                If d.Count = 1 AndAlso quarto.Contains(d(0).Id) Then l.Add(o)
            Next
            Return l
        End Function

    End Class

End Namespace
