Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>
    ''' The grade sheets (pautas) of the professional classes, P014 and its variants. A sheet has
    ''' one column per entry of its list of grade columns ("ListaNotas"), each entry
    ''' "subject#short name#module#module code#hours" (module 0 "CF": the subject's final grade; an absences column of a subject is
    ''' "subject#short name#0#Flts#Flts#", by type "#FJ#" / "#FI#"); the table has NumProcesso,
    ''' Campo2 (number and name), Campo1 (the enrolment's annotation, only when asked) and
    ''' Campo3 onwards, one per entry, in the same order.
    ''' </summary>
    Friend Module PautasProfissional

        ''' <summary>The subjects' keys of "id#short name#component" entries.</summary>
        Public Function IdsDisciplinas(disciplinas As IEnumerable(Of String)) As Dictionary(Of Integer, String)
            ' Each entry is split on "#": the part before the first "#" must be numeric to become
            ' a key, and the part after it, or "" when there is none, is its short name. For
            ' example, "12#PT#Geral" gives 12 → "PT".
            Dim res As New Dictionary(Of Integer, String)
            For Each d In If(disciplinas, New List(Of String))
                Dim p = d.Split("#"c)
                ' When a subject key repeats, the first entry keeps its short name and later ones
                ' are ignored. Entries with a non-numeric first part, such as headings, are
                ' skipped.
                If p.Length > 0 AndAlso IsNumeric(p(0)) AndAlso Not res.ContainsKey(CInt(p(0))) Then res(CInt(p(0))) = If(p.Length > 1, p(1), "")
            Next
            Return res
        End Function

        ''' <summary>
        ''' The grade columns of the subjects in the classes: each module graded in the period
        ''' (up to dataFim; from dataInicio too with soNoIntervalo; every module with todosModulos),
        ''' then the subject's absence columns (marcasFaltas: "Flts", or "FJ" and "FI").
        ''' </summary>
        Public Function ColunasPauta(disciplinas As IEnumerable(Of String), turmas As IEnumerable(Of Integer), dataInicio As Date, dataFim As Date, marcasFaltas As String(),
                                     ordemNatural As Boolean, incluirEquivalencias As Boolean, todosModulos As Boolean, incluirFCT As Boolean, soNoIntervalo As Boolean,
                                     Optional alunos As IEnumerable(Of Integer) = Nothing) As List(Of String)
            ' The subject keys drive both the SQL filter and the outer loop below, so columns come
            ' out grouped subject by subject in the order discs.Keys yields them.
            Dim discs = IdsDisciplinas(disciplinas)
            Dim res As New List(Of String)
            ' One row per subject and module distributed to any of the classes. comnota is true
            ' when at least one grade of that module passes every filter: not blank, not an
            ' equivalence unless incluirEquivalencias, dated before the day after dataFim (so the
            ' whole end day and undated grades count), on or after dataInicio only with
            ' soNoIntervalo, and from the given students when that array is not empty. Subjects
            ' whose internal code is '2' are dropped unless incluirFCT. Order is number then code
            ' with ordemNatural, otherwise distribution order then number.
            Dim mods = PQ("SELECT mc.fk_disciplina, mo.pk_modulocurricular, coalesce(mo.codigo, '') AS codigo, coalesce(mo.numero, 0) AS numero, coalesce(min(dm.ordem), 0) AS ordem, " &
                          "coalesce(max(mo.cargahoraria), 0) AS horas, bool_or(lmm.nota IS NOT NULL AND lmm.nota <> '' AND (@eq OR NOT lmm.equivalencia) " &
                          "  AND (lmm.datanota IS NULL OR lmm.datanota < @f::date + 1) AND (NOT @i OR lmm.datanota >= @d) " &
                          "  AND (cardinality(@al::int[]) = 0 OR m.fk_aluno = ANY(@al))) AS comnota " &
                          "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                          "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                          "LEFT JOIN linhamatriculamodulo lmm ON lmm.fk_distribuicaomodulo = dm.pk_distribuicaomodulo LEFT JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula " &
                          "LEFT JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                          "WHERE oc.fk_turma = ANY(@t) AND mc.fk_disciplina = ANY(@ds) AND (@fct OR coalesce(d.codigointerno, '') <> '2') " &
                          "GROUP BY mc.fk_disciplina, mo.pk_modulocurricular, mo.codigo, mo.numero " & If(ordemNatural, "ORDER BY 4, 3", "ORDER BY 5, 4"),
                          "t", PArr(turmas), "ds", discs.Keys.ToArray(), "fct", incluirFCT, "eq", incluirEquivalencias, "f", dataFim, "d", dataInicio, "i", soNoIntervalo,
                          "al", PArr(alunos))
            ' Every row of mods is scanned for each subject, so a subject's modules keep the SQL
            ' order within its group.
            For Each idDisc In discs.Keys
                Dim sigla = discs(idDisc)
                For Each r As DataRow In mods.Rows
                    If RI(r, "fk_disciplina") <> idDisc Then Continue For
                    If Not todosModulos AndAlso Not RB(r, "comnota") Then Continue For
                    ' A module without a code is shown by its number: numero 3 with codigo ''
                    ' gives "3".
                    Dim codigo = If(RS(r, "codigo") <> "", RS(r, "codigo"), CStr(RI(r, "numero")))
                    ' The entry has the shape TabelaPauta parses: subject, short name, module key,
                    ' code, hours. For example, 50 hours gives "12#PT#345#M3#50h#". The module key
                    ' in the third part is what TabelaPauta looks grades up by.
                    res.Add(idDisc & "#" & sigla & "#" & RI(r, "pk_modulocurricular") & "#" & codigo & "#" & FormatNumber(RD(r, "horas"), 0) & "h#")
                Next
                ' Absence columns follow all of the subject's module columns. Module 0 and a mark
                ' in the fourth part make TabelaPauta read them as absence counts of that mark.
                If marcasFaltas IsNot Nothing Then
                    For Each marca In marcasFaltas
                        ' For instance, marcasFaltas {"FJ", "FI"} on subject 12 adds
                        ' "12#PT#0#FJ#FJ#" and "12#PT#0#FI#FI#".
                        res.Add(idDisc & "#" & sigla & "#0#" & marca & "#" & marca & "#")
                    Next
                End If
            Next
            ' A subject with no qualifying modules and no marcasFaltas contributes no columns at
            ' all.
            Return res
        End Function

        ''' <summary>The students of the class (or of the last of the classes): enrolment, student, process, order number, name, annotation.</summary>
        Public Function AlunosPauta(idTurma As Integer, ordemAlfabetica As Boolean, Optional alunos As IEnumerable(Of Integer) = Nothing) As DataTable
            ' averbamento is the situation's description (or abbreviation) plus its date as
            ' DD-MM-YYYY when the enrolment's situation is inactive, and the enrolment's
            ' observations otherwise. An enrolment with no situation counts as active.
            ' Alphabetical order sorts by name then order number; otherwise by order number then
            ' name. An empty student array keeps the whole class.
            Return PQ("SELECT m.pk_matricula, m.fk_aluno, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(i.nome, '') AS nome, " &
                      "CASE WHEN NOT coalesce(s.activa, true) THEN trim(coalesce(s.descricao, s.abreviatura, '') || ' ' || coalesce(to_char(m.datasituacao, 'DD-MM-YYYY'), '')) ELSE coalesce(m.observacoes, '') END AS averbamento " &
                      "FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                      "WHERE m.fk_turma = @t AND (cardinality(@al::int[]) = 0 OR m.fk_aluno = ANY(@al)) ORDER BY " & If(ordemAlfabetica, "5, 4", "4, 5"), "t", idTurma, "al", PArr(alunos))
        End Function

        ''' <summary>
        ''' The grade sheet: one row per student of the class with the grade of each module
        ''' column (best grade of the module in the classes up to dataFim, from dataInicio with
        ''' soNoIntervalo) and the lessons missed in each absences column (types given by
        ''' tiposFalta when not empty; "FJ"/"FI" columns count the types of that abbreviation,
        ''' with FD joined to FJ or FI when asked).
        ''' </summary>
        Public Function TabelaPauta(colunas As List(Of String), turmas As IEnumerable(Of Integer), idTurma As Integer, dataInicio As Date, dataFim As Date,
                                    inicioFaltas As Date, fimFaltas As Date, ordemAlfabetica As Boolean, numeroProcesso As Boolean, tiposFalta As IEnumerable(Of Integer),
                                    incluirEquivalencias As Boolean, mostraAverbamento As Boolean, soNoIntervalo As Boolean, escondeNome As Boolean,
                                    Optional juntarFDcomFJ As Boolean = False, Optional juntarFIcomFD As Boolean = False, Optional alunos As IEnumerable(Of Integer) = Nothing) As DataTable
            ' Non-positive class keys are dropped. The remaining classes are where grades and
            ' absences are looked for, while idTurma alone decides which students are listed.
            Dim lt = If(turmas, New List(Of Integer)).Where(Function(x) x > 0).ToList()
            ' With no class given, the last of the list is used. For example, turmas {5, 0, 7} and
            ' idTurma 0 give lt {5, 7} and idTurma 7.
            If idTurma = 0 AndAlso lt.Count > 0 Then idTurma = lt.Last()
            ' The listed class is always searched for grades too: idTurma 9 with {5, 7} makes lt
            ' {5, 7, 9}.
            If Not lt.Contains(idTurma) Then lt.Add(idTurma)
            Dim dt As New DataTable("Pauta")
            dt.Columns.Add("NumProcesso", GetType(Integer))
            dt.Columns.Add("Campo2", GetType(String))
            ' Campo1 exists only with mostraAverbamento, so the grade columns are always named
            ' Campo3 onwards, whether or not it is present.
            If mostraAverbamento Then dt.Columns.Add("Campo1", GetType(String))
            ' One string column per entry of colunas, in the same order. Cell i below is written
            ' to Campo(i + 3).
            For i = 0 To If(colunas, New List(Of String)).Count - 1
                dt.Columns.Add("Campo" & (i + 3), GetType(String))
            Next
            Dim alunosDt = AlunosPauta(idTurma, ordemAlfabetica, alunos)
            ' Without students, the table still has every column, so a report bound to it keeps
            ' its layout.
            If alunosDt.Rows.Count = 0 Then Return dt
            ' The student keys restrict both queries below to the listed students, even when they
            ' come from other classes in lt.
            Dim ids = alunosDt.Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "fk_aluno")).ToList()
            Dim notas As New Dictionary(Of String, String)
            Dim porDisciplina As New Dictionary(Of String, List(Of Double))
            ' Rows are ordered by grade date with undated ones first, so for the same student and
            ' module a later-dated grade replaces an earlier one in notas.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, dm.fk_modulocurricular, lmm.nota, mc.fk_disciplina FROM linhamatriculamodulo lmm " &
                                       "JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                                       "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo " &
                                       "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                                       "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                                       "WHERE m.fk_turma = ANY(@t) AND m.fk_aluno = ANY(@a) AND coalesce(lmm.nota, '') <> '' AND (@eq OR NOT lmm.equivalencia) " &
                                       "AND (lmm.datanota IS NULL OR lmm.datanota < @f::date + 1) AND (NOT @i OR lmm.datanota >= @d) ORDER BY lmm.datanota NULLS FIRST",
                                       "t", lt.ToArray(), "a", ids.ToArray(), "eq", incluirEquivalencias, "f", dataFim, "i", soNoIntervalo, "d", dataInicio).Rows
                ' Key "student_module", matching the lookup of module columns below.
                notas(RI(r, "fk_aluno") & "_" & RI(r, "fk_modulocurricular")) = RS(r, "nota")
                ' Key "student_subject", shared with the CF lookup below. The list is created even
                ' when no grade is numeric, and the CF branch turns that case into "".
                Dim kd = RI(r, "fk_aluno") & "_" & RI(r, "fk_disciplina")
                If Not porDisciplina.ContainsKey(kd) Then porDisciplina(kd) = New List(Of Double)
                ' Only grades that TurmaService.NotaNumero turns into a value above 0 count toward
                ' the subject's final grade. Every graded row of a module adds to the list, not
                ' just the one kept in notas.
                If TurmaService.NotaNumero(RS(r, "nota")) > 0 Then porDisciplina(kd).Add(TurmaService.NotaNumero(RS(r, "nota")))
            Next
            Dim faltas As New Dictionary(Of String, Integer)
            ' Counts absence periods per student, subject and upper-cased type abbreviation, from
            ' inicioFaltas up to the whole of fimFaltas' day. An empty tiposFalta array keeps
            ' every type.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, mc.fk_disciplina, upper(coalesce(tf.abreviatura, '')) AS tipo, count(*) AS n FROM tempotipofalta ttf " &
                                       "JOIN linhamatriculafalta lf ON lf.pk_linhamatriculafalta = ttf.fk_linhamatriculafalta JOIN linhamatricula lm ON lm.pk_linhamatricula = lf.fk_linhamatricula " &
                                       "JOIN matricula m ON m.pk_matricula = lm.fk_matricula JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                                       "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                                       "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular LEFT JOIN tipofalta tf ON tf.pk_tipofalta = ttf.fk_tipofalta " &
                                       "WHERE m.fk_turma = ANY(@t) AND m.fk_aluno = ANY(@a) AND lf.datafalta >= @di AND lf.datafalta < @df::date + 1 " &
                                       "AND (cardinality(@tp::int[]) = 0 OR ttf.fk_tipofalta = ANY(@tp)) GROUP BY 1, 2, 3",
                                       "t", lt.ToArray(), "a", ids.ToArray(), "di", inicioFaltas, "df", fimFaltas, "tp", PArr(tiposFalta)).Rows
                Dim tipo = RS(r, "tipo")
                ' Every type counts in the "Flts" column, so a single group row can add to several
                ' marks.
                Dim marcas As New List(Of String) From {"Flts"}
                ' FD goes to FJ only with juntarFDcomFJ. For example, FD with that flag adds its
                ' count to Flts and FJ.
                If tipo = "FJ" OrElse (tipo = "FD" AndAlso juntarFDcomFJ) Then marcas.Add("FJ")
                If tipo = "FI" OrElse (tipo = "FD" AndAlso juntarFIcomFD) Then marcas.Add("FI")
                ' FD with neither flag is counted under FI. With both flags it reaches both FJ and
                ' FI.
                If tipo = "FD" AndAlso Not juntarFDcomFJ AndAlso Not juntarFIcomFD Then marcas.Add("FI")
                For Each mk In marcas
                    ' Key "student_subject_mark", the same shape the absence cells look up with
                    ' the subject and the fourth part of the column entry.
                    Dim k = RI(r, "fk_aluno") & "_" & RI(r, "fk_disciplina") & "_" & mk
                    ' Group rows of different types that land on the same mark add up: 3 FJ and 2
                    ' FI give Flts 5.
                    faltas(k) = If(faltas.ContainsKey(k), faltas(k), 0) + RI(r, "n")
                Next
            Next
            For Each a As DataRow In alunosDt.Rows
                Dim row = dt.NewRow()
                ' The number shown beside the name is the process number or the order number in
                ' the class. The NumProcesso column always holds the process number.
                Dim num = If(numeroProcesso, RI(a, "numeroprocesso"), RI(a, "numeroordemturma"))
                row("NumProcesso") = RI(a, "numeroprocesso")
                ' With escondeNome the cell has the number only, e.g. "7"; otherwise "7 - "
                ' followed by the name.
                row("Campo2") = If(escondeNome, CStr(num), num & " - " & RS(a, "nome"))
                If mostraAverbamento Then row("Campo1") = RS(a, "averbamento")
                For i = 0 To colunas.Count - 1
                    Dim p = colunas(i).Split("#"c)
                    Dim v = ""
                    ' Entries with fewer than four parts, or a non-numeric subject, leave the cell
                    ' empty.
                    If p.Length >= 4 AndAlso IsNumeric(p(0)) Then
                        ' CF is tested first because a CF entry also has module 0 and would
                        ' otherwise fall into the absences branch.
                        If p(3) = "CF" Then
                            ' the subject's final grade: the mean of its module grades, rounded
                            Dim kd = RI(a, "fk_aluno") & "_" & p(0)
                            ' The mean of the numeric module grades rounded half away from zero:
                            ' 12, 13, 14 give 13, and 12, 13 give 12.5 and so 13. A subject with
                            ' no numeric grade shows "".
                            v = If(porDisciplina.ContainsKey(kd) AndAlso porDisciplina(kd).Count > 0, CStr(CInt(Math.Round(porDisciplina(kd).Average(), MidpointRounding.AwayFromZero))), "")
                        ElseIf p(2) = "0" OrElse p(3) = "Flts" OrElse p(3) = "FJ" OrElse p(3) = "FI" Then
                            ' Any entry with module 0, or a mark code, reads the absence count of
                            ' that mark. The fourth part must be exactly "Flts", "FJ" or "FI" to
                            ' match a key built above.
                            Dim k = RI(a, "fk_aluno") & "_" & p(0) & "_" & p(3)
                            ' Absence cells default to "0", while grade cells default to "".
                            v = If(faltas.ContainsKey(k), CStr(faltas(k)), "0")
                        ElseIf IsNumeric(p(2)) Then
                            Dim k = RI(a, "fk_aluno") & "_" & p(2)
                            ' The grade is shown as stored, not converted to a number.
                            v = If(notas.ContainsKey(k), notas(k), "")
                        End If
                    End If
                    row("Campo" & (i + 3)) = v
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>Hours of lessons given and of lessons missed per student and subject in the classes; key "student_subject".</summary>
        Public Sub HorasAssiduidade(turmas As IEnumerable(Of Integer), dadas As Dictionary(Of Integer, Double), faltas As Dictionary(Of String, Double))
            ' Lessons given per subject across the classes, with one summary counting as its
            ' number of lesson periods, or as 1 when that is missing. These totals are per subject
            ' and shared by every student.
            For Each r As DataRow In PQ("SELECT mc.fk_disciplina, sum(coalesce(ps.numerotempos, 1)) AS n FROM professorsumario ps JOIN ofertaturno ot ON ot.pk_ofertaturno = ps.fk_ofertaturno " &
                                       "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                                       "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE oc.fk_turma = ANY(@t) GROUP BY 1", "t", PArr(turmas)).Rows
                ' Assignment replaces any value the caller's dictionary already holds for that
                ' subject.
                dadas(RI(r, "fk_disciplina")) = RD(r, "n")
            Next
            ' Absence periods per student and subject in the classes, whatever their date or type,
            ' leaving out those marked as recovered.
            For Each r As DataRow In PQ("SELECT m.fk_aluno, mc.fk_disciplina, count(*) AS n FROM tempotipofalta ttf JOIN linhamatriculafalta lf ON lf.pk_linhamatriculafalta = ttf.fk_linhamatriculafalta " &
                                       "JOIN linhamatricula lm ON lm.pk_linhamatricula = lf.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                                       "JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno JOIN ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular " &
                                       "JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                                       "WHERE m.fk_turma = ANY(@t) AND NOT ttf.recuperada GROUP BY 1, 2", "t", PArr(turmas)).Rows
                ' Key "student_subject", the form TabelaAssiduidade looks absences up with.
                faltas(RI(r, "fk_aluno") & "_" & RI(r, "fk_disciplina")) = RD(r, "n")
            Next
        End Sub

    End Module

    Partial Public Class ImpressoesService

        ''' <summary>The grade sheet of a class (P014), one column per entry of the list of grade columns.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodica(disciplinas As List(Of String), listaNotas As List(Of String), idTurma As Integer, dataInicio As Date, dataFim As Date,
                                                        ordemNatural As Boolean, idEscola As Integer, ordemAlfabetica As Boolean, numeroProcesso As Boolean, incluirEquivalencias As Boolean,
                                                        tiposFalta As List(Of Integer), mostraAverbamento As Boolean, modulosFinaisNaoAvaliados As Boolean, escondeNome As Boolean) As DataTable
            ' One class both for the grades and for the students, absences over the same dates as
            ' the grades, and grades from any date up to dataFim.
            Return TabelaPauta(listaNotas, {idTurma}, idTurma, dataInicio, dataFim, dataInicio, dataFim, ordemAlfabetica, numeroProcesso, tiposFalta, incluirEquivalencias,
                               mostraAverbamento, False, escondeNome)
        End Function

        ''' <summary>The grade columns of the sheet over the course's classes (P014b/P014c).</summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014b(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                                       comFaltas As Boolean, ordemNatural As Boolean, incluirEquivalencias As Boolean, modulosSemNotas As Boolean, incluirFCT As Boolean) As List(Of String)
            Return ColunasPauta(disciplinas, turmas, dataInicio, dataFim, If(comFaltas, {"Flts"}, Nothing), ordemNatural, incluirEquivalencias, modulosSemNotas, incluirFCT, False)
        End Function

        ''' <summary>The grade sheet over the course's classes (P014b/P014c): grades up to dataFim (in the period with soNotasNoIntervalo), absences between the absence dates.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodica_014b(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                             inicioFaltas As Date, fimFaltas As Date, ordemNatural As Boolean, idEscola As Integer, ordemAlfabetica As Boolean,
                                                             numeroProcesso As Boolean, tiposFalta As List(Of Integer), incluirEquivalencias As Boolean, mostraAverbamento As Boolean,
                                                             soNotasNoIntervalo As Boolean, modulosSemNotas As Boolean, escondeNome As Boolean, idTurma As Integer) As DataTable
            ' Passing the class explicitly lets the students come from one class while grades and
            ' absences are gathered from all of turmas.
            Return TabelaPauta(listaNotas, turmas, idTurma, dataInicio, dataFim, inicioFaltas, fimFaltas, ordemAlfabetica, numeroProcesso, tiposFalta, incluirEquivalencias,
                               mostraAverbamento, soNotasNoIntervalo, escondeNome)
        End Function

        ''' <summary>The grade columns of P014d: modules and, with comFaltas, the justified (FJ) and unjustified (FI) absences of each subject.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014d(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                                       comFaltas As Boolean, ordemNatural As Boolean, incluirFCT As Boolean) As List(Of String)
            ' Equivalences always count when deciding which modules have grades, and only modules
            ' with a grade get a column. The "FJ"/"FI" columns match the marks TabelaPauta fills.
            Return ColunasPauta(disciplinas, turmas, dataInicio, dataFim, If(comFaltas, {"FJ", "FI"}, Nothing), ordemNatural, True, False, incluirFCT, False)
        End Function

        ''' <summary>The grade sheet of P014d (absences split in justified and unjustified; disciplinary ones joined as asked).</summary>
        Public Function ImprimirPautaAvaliacaoPeriodica_014d(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                             ordemNatural As Boolean, idEscola As Integer, ordemAlfabetica As Boolean, numeroProcesso As Boolean,
                                                             juntarFDcomFJ As Boolean, juntarFIcomFD As Boolean, mostraAverbamento As Boolean, soNotasNoIntervalo As Boolean, escondeNome As Boolean) As DataTable
            ' Class 0 makes TabelaPauta list the students of the last class of turmas. Nothing for
            ' the types keeps every absence type, and equivalences are always included, in line
            ' with the column list above.
            Return TabelaPauta(listaNotas, turmas, 0, dataInicio, dataFim, dataInicio, dataFim, ordemAlfabetica, numeroProcesso, Nothing, True,
                               mostraAverbamento, soNotasNoIntervalo, escondeNome, juntarFDcomFJ, juntarFIcomFD)
        End Function

        ''' <summary>The grade columns of P014f (for the students given, when given).</summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                                       comFaltas As Boolean, ordemNatural As Boolean, incluirEquivalencias As Boolean, incluirFCT As Boolean,
                                                                       Optional alunos As List(Of DTOListaAlunosDirectorTurma) = Nothing) As List(Of String)
            ' Only the students' keys are passed on, so a module gets a column only when one of
            ' those students has a qualifying grade.
            Return ColunasPauta(disciplinas, turmas, dataInicio, dataFim, If(comFaltas, {"Flts"}, Nothing), ordemNatural, incluirEquivalencias, False, incluirFCT, False,
                                If(alunos Is Nothing, Nothing, alunos.Select(Function(a) a.FK_Aluno)))
        End Function

        ''' <summary>The grade sheet of P014f: the students given of the class.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodica_014f(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                             ordemNatural As Boolean, idEscola As Integer, ordemAlfabetica As Boolean, numeroProcesso As Boolean, tiposFalta As List(Of Integer),
                                                             incluirEquivalencias As Boolean, mostraAverbamento As Boolean, idTurma As Integer, alunos As List(Of DTOListaAlunosDirectorTurma),
                                                             escondeNome As Boolean) As DataTable
            ' The same students limit the rows. Absences use the grade dates, and grades are taken
            ' from any date up to dataFim.
            Return TabelaPauta(listaNotas, turmas, idTurma, dataInicio, dataFim, dataInicio, dataFim, ordemAlfabetica, numeroProcesso, tiposFalta, incluirEquivalencias,
                               mostraAverbamento, False, escondeNome, alunos:=If(alunos Is Nothing, Nothing, alunos.Select(Function(a) a.FK_Aluno)))
        End Function

    End Class

    Partial Public Class ImpressoesServiceNew2

        ''' <summary>The grade columns of P014P.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014P(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                                       comFaltas As Boolean, ordemNatural As Boolean, incluirEquivalencias As Boolean, incluirFCT As Boolean) As List(Of String)
            ' Only graded modules get columns, with one "Flts" column per subject when comFaltas.
            Return ColunasPauta(disciplinas, turmas, dataInicio, dataFim, If(comFaltas, {"Flts"}, Nothing), ordemNatural, incluirEquivalencias, False, incluirFCT, False)
        End Function

        ''' <summary>The grade sheet of P014P for a class of the course.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodica_014P(disciplinas As List(Of String), listaNotas As List(Of String), turmas As List(Of Integer), dataInicio As Date, dataFim As Date,
                                                             inicioFaltas As Date, fimFaltas As Date, ordemNatural As Boolean, idEscola As Integer, ordemAlfabetica As Boolean,
                                                             numeroProcesso As Boolean, tiposFalta As List(Of Integer), incluirEquivalencias As Boolean, mostraAverbamento As Boolean,
                                                             idTurma As Integer) As DataTable
            ' Grades from any date up to dataFim, names always shown, and FD counted under FI,
            ' since neither join flag is passed.
            Return TabelaPauta(listaNotas, turmas, idTurma, dataInicio, dataFim, inicioFaltas, fimFaltas, ordemAlfabetica, numeroProcesso, tiposFalta, incluirEquivalencias,
                               mostraAverbamento, False, False)
        End Function

    End Class

    Partial Public Class ImpressoesServiceNew

        ''' <summary>
        ''' The attendance sheet (P014e): per student, per subject of the course's classes, the
        ''' percentage of the lessons given that the student attended (Campo3 onwards, one per
        ''' subject of disciplinas); apenasSituacaoX keeps only the active enrolments.
        ''' </summary>
        Public Function ImprimirPautaAssiduidadePeriodica(disciplinas As List(Of String), listaModulos As List(Of String), turmas As List(Of Integer), ordemNatural As Boolean,
                                                          idEscola As Integer, ordemAlfabetica As Boolean, numeroProcesso As Boolean, apenasSituacaoX As Boolean,
                                                          sumariosPorHoraInicioFim As Boolean, tipoMXPortaria235 As Boolean, faltasPorAnoLetivo As Boolean) As DataTable
            ' A limit of -1 turns the filter off, so every student of the last class appears, and
            ' only active ones with apenasSituacaoX.
            Return TabelaAssiduidade(disciplinas, turmas, ordemAlfabetica, numeroProcesso, apenasSituacaoX, -1, False)
        End Function

        ''' <summary>The attendance sheet (P014e) of the students with a subject below the limit (menos90) or with every subject at or above it.</summary>
        Public Function ImprimirPautaAssiduidadePeriodicaComFiltro(disciplinas As List(Of String), listaModulos As List(Of String), turmas As List(Of Integer), ordemNatural As Boolean,
                                                                   idEscola As Integer, ordemAlfabetica As Boolean, numeroProcesso As Boolean, limiteAssiduidade As Double, menos90 As Boolean,
                                                                   sumariosPorHoraInicioFim As Boolean, tipoMXPortaria235 As Boolean, faltasPorAnoLetivo As Boolean) As DataTable
            ' Inactive enrolments are kept here. menos90 decides whether students below the limit
            ' or students with no subject below it are listed.
            Return TabelaAssiduidade(disciplinas, turmas, ordemAlfabetica, numeroProcesso, False, limiteAssiduidade, menos90)
        End Function

        ''' <summary>
        ''' Percentages come from subject totals of lessons given and per-student absence counts,
        ''' both filled by HorasAssiduidade. A subject with no lessons shows "--" and is ignored by
        ''' the filter.
        ''' </summary>
        Private Function TabelaAssiduidade(disciplinas As List(Of String), turmas As List(Of Integer), ordemAlfabetica As Boolean, numeroProcesso As Boolean,
                                           soActivas As Boolean, limite As Double, abaixo As Boolean) As DataTable
            ' One column per distinct subject key, in the order the keys come out. Short names are
            ' not used here.
            Dim discs = IdsDisciplinas(disciplinas).Keys.ToList()
            Dim dt As New DataTable("Assiduidade")
            dt.Columns.Add("NumProcesso", GetType(Integer))
            dt.Columns.Add("Campo2", GetType(String))
            For i = 0 To discs.Count - 1
                dt.Columns.Add("Campo" & (i + 3), GetType(String))
            Next
            Dim lt = If(turmas, New List(Of Integer)).Where(Function(x) x > 0).ToList()
            ' With no valid class the table keeps only its columns.
            If lt.Count = 0 Then Return dt
            Dim dadas As New Dictionary(Of Integer, Double), faltas As New Dictionary(Of String, Double)
            HorasAssiduidade(lt, dadas, faltas)
            Dim sqlA = "SELECT m.fk_aluno, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(m.numeroordemturma, 0) AS numeroordemturma, coalesce(i.nome, '') AS nome, coalesce(s.activa, true) AS activa " &
                       "FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula WHERE m.fk_turma = @t ORDER BY " &
                       If(ordemAlfabetica, "4, 3", "3, 4")
            ' Students are listed from the last class of the list, while lessons and absences come
            ' from all of them.
            For Each a As DataRow In PQ(sqlA, "t", lt.Last()).Rows
                ' An enrolment without a situation counts as active, so it is kept.
                If soActivas AndAlso Not RB(a, "activa") Then Continue For
                Dim percs As New List(Of Double?)
                For Each d In discs
                    ' Nothing marks a subject with no lesson given, which avoids dividing by zero.
                    If Not dadas.ContainsKey(d) OrElse dadas(d) = 0 Then
                        percs.Add(Nothing)
                    Else
                        Dim k = RI(a, "fk_aluno") & "_" & d
                        Dim f = If(faltas.ContainsKey(k), faltas(k), 0)
                        ' Example: 30 lessons given and 4 missed give 26 × 100 / 30 = 86.67,
                        ' rounded to 86.7. More absences than lessons are clamped to 0%.
                        percs.Add(Math.Round(Math.Max(0, dadas(d) - f) * 100 / dadas(d), 1))
                    End If
                Next
                If limite >= 0 Then
                    ' Only subjects with lessons take part. A student with no such subject is
                    ' never "below" and is listed only when abaixo is false.
                    Dim algumAbaixo = percs.Any(Function(p) p.HasValue AndAlso p.Value < limite)
                    ' With abaixo true only students with some subject under the limit stay; with
                    ' abaixo false only those with none under it.
                    If abaixo <> algumAbaixo Then Continue For
                End If
                Dim row = dt.NewRow()
                row("NumProcesso") = RI(a, "numeroprocesso")
                ' The number before the name is the process number or the order number in the
                ' class. NumProcesso always holds the process number.
                row("Campo2") = If(numeroProcesso, RI(a, "numeroprocesso"), RI(a, "numeroordemturma")) & " - " & RS(a, "nome")
                For i = 0 To percs.Count - 1
                    ' Format "0.#" drops a zero decimal: 100 gives "100%" and 86.7 gives "86.7%",
                    ' with the separator following the current culture.
                    row("Campo" & (i + 3)) = If(percs(i).HasValue, percs(i).Value.ToString("0.#") & "%", "--")
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

    End Class

End Namespace
