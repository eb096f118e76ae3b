Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The common work of a student's evaluation sheets (registo de avaliação, fichas): one row
    ''' per subject of the class with the grade, the descriptive synthesis, the domain grades,
    ''' the lessons planned/given/attended and the absences of the term.
    ''' </summary>
    Friend Module FichaAluno

        ''' <summary>Start and end of a term (end of its interim evaluation when intercalar) from the school year of the class (anolectivo).</summary>
        Friend Function DatasPeriodo(pkTurma As Integer, periodo As Integer, intercalar As Boolean) As Date()
            ' The term number is spliced into the column names (p1datainicio, p2datafim…), so it
            ' is first forced into 1..3; for example periodo 0 reads the p1 columns and periodo 5
            ' reads the p3 columns. Callers still keep their own unclamped number in
            ' Opcoes.Periodo.
            Dim p = Math.Max(1, Math.Min(3, periodo))
            ' With intercalar, the end is the interim end of the term, or the term's end when that
            ' is null. Ordering by (a.fk_escola = t.fk_escola) DESC NULLS LAST puts the year row
            ' of the class's own school first, then other schools, then rows where the comparison
            ' is null. LIMIT 1 keeps only the first of these.
            Dim dt = Db.Q("SELECT a.p" & p & "datainicio AS inicio, " & If(intercalar, "coalesce(a.p" & p & "datafimintercalar, a.p" & p & "datafim)", "a.p" & p & "datafim") & " AS fim " &
                          "FROM turma t JOIN anolectivo a ON a.ano = t.anolectivo WHERE t.pk_turma = @t ORDER BY (a.fk_escola = t.fk_escola) DESC NULLS LAST LIMIT 1", "t", pkTurma)
            ' When the class or its school year is not found, the range is left fully open. The
            ' date filters in Ficha then exclude nothing.
            If dt.Rows.Count = 0 Then Return {Date.MinValue, Date.MaxValue}
            Dim r = dt.Rows(0)
            ' Each end is widened on its own when it is null, so a year with a start date but no
            ' end date gives {start, Date.MaxValue}.
            Return {If(IsDBNull(r("inicio")), Date.MinValue, CDate(r("inicio"))), If(IsDBNull(r("fim")), Date.MaxValue, CDate(r("fim")))}
        End Function

        ''' <summary>
        ''' The settings of one sheet, built by NovasOpcoes, adjusted by each report and read by
        ''' Ficha. IdMomento 0 selects the classic-term branch of the queries (periodo with no
        ''' fk_organizacaoperiodo). Any other value selects the branch for that evaluation moment.
        ''' </summary>
        Friend Class Opcoes
            Public PkMatricula As Integer
            Public PkTurma As Integer
            Public Periodo As Integer
            Public IdMomento As Integer
            Public Intercalar As Boolean
            Public Inicio As Date = Date.MinValue
            Public Termo As Date = Date.MaxValue
            Public ComParametros As Boolean
            Public ComAlineas As Boolean
            Public ComCF As Boolean
            Public AulasPelosSumarios As Boolean
            Public SoComAvaliacao As Boolean
        End Class

        ''' <summary>
        ''' Classic-term options. A pkTurma of 0 is replaced by the enrolment's class before the
        ''' dates are read, because DatasPeriodo and every class query in Ficha need a real class.
        ''' </summary>
        Friend Function NovasOpcoes(pkMatricula As Integer, pkTurma As Integer, periodo As Integer, intercalar As Boolean) As Opcoes
            If pkTurma = 0 Then pkTurma = Db.Int("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", pkMatricula)
            Dim d = DatasPeriodo(pkTurma, periodo, intercalar)
            Return New Opcoes With {.PkMatricula = pkMatricula, .PkTurma = pkTurma, .Periodo = periodo, .Intercalar = intercalar, .Inicio = d(0), .Termo = d(1)}
        End Function

        ''' <summary>
        ''' Moment options. The dates come from the moment rather than from anolectivo, and Termo
        ''' stays open unless the moment has an end date later than MinValue. Periodo takes the
        ''' moment's classic period, because aulasturma and averbamento are keyed by period. A
        ''' missing moment falls back to term 1.
        ''' </summary>
        Friend Function NovasOpcoes(pkMatricula As Integer, pkTurma As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, intercalar As Boolean) As Opcoes
            If momento Is Nothing Then Return NovasOpcoes(pkMatricula, pkTurma, 1, intercalar)
            If pkTurma = 0 Then pkTurma = Db.Int("SELECT fk_turma FROM matricula WHERE pk_matricula = @m", "m", pkMatricula)
            Return New Opcoes With {.PkMatricula = pkMatricula, .PkTurma = pkTurma, .Periodo = momento.PeriodoClassico, .IdMomento = momento.Id, .Intercalar = intercalar,
                                    .Inicio = momento.Inicio, .Termo = If(momento.TemDataFim AndAlso momento.Fim > Date.MinValue, momento.Fim, Date.MaxValue)}
        End Function

        ''' <summary>
        ''' Rows: PK_Disciplina, Ordem, Disciplina, Abreviatura, Avaliacao (and Nota), CF,
        ''' Avaliacao_Qualitativa, SinteseDescritiva (apreciacaodisciplina), Parametros (evaluation parameter: grade; ...),
        ''' A_Previstas, A_Dadas, A_Assistidas, F_Justificadas, F_InJustificadas, F_Total,
        ''' Averbamento, Alinea, NomeAluno, Numero, Processo, Ano, Turma, Periodo.
        ''' </summary>
        Friend Function Ficha(o As Opcoes) As DataTable
            ' The column set is fixed before any query runs, so a caller gets the same schema even
            ' when the enrolment is unknown.
            Dim dt As New DataTable("Ficha")
            For Each c In {"PK_Disciplina", "Ordem", "A_Previstas", "A_Dadas", "A_Assistidas", "F_Justificadas", "F_InJustificadas", "F_Total", "Numero", "Processo"}
                dt.Columns.Add(c, GetType(Integer))
            Next
            For Each c In {"Disciplina", "Abreviatura", "Avaliacao", "Nota", "CF", "Avaliacao_Qualitativa", "SinteseDescritiva", "Parametros", "Averbamento", "Alinea",
                           "NomeAluno", "Ano", "Turma", "Periodo"}
                dt.Columns.Add(c, GetType(String))
            Next
            ' Student header. The class is joined through @t rather than m.fk_turma, so the class
            ' passed in names the row. The year is the pupil's year in the class, or else the
            ' class's year. The LEFT JOINs keep a row, with defaults, when the pupil or class data
            ' is missing.
            Dim al = Db.Q("SELECT coalesce(i.nome, '') AS nome, coalesce(m.numeroordemturma, 0) AS numero, coalesce(i.numeroprocesso, 0) AS processo, " &
                          "coalesce(a.designacao, '') AS ano, coalesce(t.designacao, '') AS turma FROM matricula m LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                          "LEFT JOIN turma t ON t.pk_turma = @t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) WHERE m.pk_matricula = @m",
                          "m", o.PkMatricula, "t", o.PkTurma)
            ' When the enrolment is unknown, the table is returned with its columns and no rows.
            If al.Rows.Count = 0 Then Return dt
            Dim a = al.Rows(0)
            ' The subjects of the class's curriculum offer, sorted by ordem and then long name
            ' (ORDER BY 4, 2). The abbreviation is the short name when it is not empty, or else
            ' the long name. grupo is null for subjects outside an option group, and the loop
            ' relies on that.
            Dim discs = Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS abrev, " &
                             "coalesce(mc.ordem, 0) AS ordem, mc.fk_grupoopcaodisciplinar AS grupo, coalesce(mc.temavaliacao, true) AS temavaliacao " &
                             "FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                             "WHERE oc.fk_turma = @t ORDER BY 4, 2", "t", o.PkTurma)
            ' The grades of this enrolment for the term or moment. The lookups in the loop use
            ' keys from PautaTurma.Chave(enrolment, subject), so presence of a key, not its value,
            ' decides temNota.
            Dim notas = PautaTurma.Notas(0, o.Periodo, o.IdMomento, o.Intercalar, o.PkMatricula)
            ' Final grades are read as the non-interim third term without a moment. When CF is not
            ' wanted, an empty dictionary keeps the later ContainsKey test free of a null check.
            Dim cfs = If(o.ComCF, PautaTurma.Notas(0, 3, 0, False, o.PkMatricula), New Dictionary(Of String, String))
            ' Absences between Inicio and Termo. As the loop reads them, each value is a pair
            ' {justified, unjustified}.
            Dim faltas = PautaTurma.Faltas(0, o.Inicio, o.Termo, o.PkMatricula)
            ' The two branches keep moment syntheses and classic-term syntheses apart: with a
            ' moment, only rows of that moment match; without one, only rows of the term that have
            ' no moment match. A null intercalar counts as false.
            Dim sinteses = Db.Q("SELECT fk_disciplina, coalesce(texto, '') AS texto, coalesce(avaliacaoqualitativa, '') AS qualitativa FROM apreciacaodisciplina " &
                                "WHERE fk_matricula = @m AND coalesce(intercalar, false) = @i AND ((@mo <> 0 AND fk_organizacaoperiodo = @mo) OR (@mo = 0 AND periodo = @p AND fk_organizacaoperiodo IS NULL))",
                                "m", o.PkMatricula, "i", o.Intercalar, "mo", o.IdMomento, "p", o.Periodo)
            ' Queried only when parameters are wanted. Nothing means Parametros stays empty. The
            ' order by subject, parameter order and name fixes the order of the joined text.
            Dim dominios = If(o.ComParametros, Db.Q("SELECT mc.fk_disciplina, coalesce(pc.parametro, '') AS dominio, coalesce(ap.nota, '') AS nota FROM avaliacaoparametro ap " &
                                                    "JOIN parametrocurriculodisciplina pc ON pc.pk_parametrocurriculodisciplina = ap.fk_parametrocurriculodisciplina " &
                                                    "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = pc.fk_matrizcurricular " &
                                                    "WHERE ap.fk_matricula = @m AND ((@mo <> 0 AND ap.fk_organizacaoperiodo = @mo) OR (@mo = 0 AND ap.periodo = @p AND ap.fk_organizacaoperiodo IS NULL)) " &
                                                    "ORDER BY mc.fk_disciplina, coalesce(pc.ordem, 0), pc.parametro",
                                                    "m", o.PkMatricula, "mo", o.IdMomento, "p", o.Periodo), Nothing)
            ' Planned and given lessons are summed per subject for the class and classic period,
            ' not for the moment or the date range.
            Dim aulas = Db.Q("SELECT fk_disciplina, coalesce(sum(previstas), 0) AS previstas, coalesce(sum(dadas), 0) AS dadas FROM aulasturma WHERE fk_turma = @t AND periodo = @p GROUP BY fk_disciplina",
                             "t", o.PkTurma, "p", o.Periodo)
            ' The alternative count of given lessons comes from summaries within the date range.
            ' Each summary counts its tempos, or 1 when null; for example, summaries with tempos 2
            ' and null give 3. Only the date part of Inicio and Termo is compared.
            Dim sumarios = If(o.AulasPelosSumarios, Db.Q("SELECT fk_disciplina, coalesce(sum(coalesce(tempos, 1)), 0) AS dadas FROM sumarioturma WHERE fk_turma = @t AND data >= @i AND data <= @f GROUP BY fk_disciplina",
                                                         "t", o.PkTurma, "i", o.Inicio.Date, "f", o.Termo.Date), Nothing)
            ' Keyed by enrolment, as the lookup below shows, so one text applies to the whole
            ' sheet.
            Dim averb = PautaTurma.Averbamentos(0, o.Periodo, o.PkMatricula)
            ' The distinct trimmed types of the enrolment's annotations up to and including the
            ' period, blanks dropped, joined with "; ". Types "A" and "B" give "A; B". The same
            ' text is put on every row.
            Dim alineas = If(o.ComAlineas, String.Join("; ", Db.Q("SELECT DISTINCT trim(tipo) AS tipo FROM averbamento WHERE fk_matricula = @m AND periodo <= @p AND coalesce(trim(tipo), '') <> '' ORDER BY 1",
                                                                   "m", o.PkMatricula, "p", o.Periodo).Rows.Cast(Of DataRow)().Select(Function(x) Db.Str(x, "tipo"))), "")

            ' One candidate row per subject of the offer; the two tests below can skip a subject.
            For Each d As DataRow In discs.Rows
                Dim id = Db.I(d, "pk_disciplina")
                Dim k = PautaTurma.Chave(o.PkMatricula, id)
                ' A subject with no absence entry counts as {0, 0}, so the sums below need no
                ' extra check.
                Dim f = If(faltas.ContainsKey(k), faltas(k), New Integer() {0, 0})
                ' Only the first synthesis of the subject is used if more than one matches.
                Dim s = sinteses.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.I(x, "fk_disciplina") = id)
                Dim temNota = notas.ContainsKey(k)
                ' subjects of an option group only for the students who take them (with grade, synthesis or absences)
                If Not IsDBNull(d("grupo")) AndAlso Not temNota AndAlso s Is Nothing AndAlso f(0) + f(1) = 0 Then Continue For
                ' When only graded subjects are wanted, a subject without a grade key is dropped
                ' even outside an option group. A key holding an empty grade still counts as
                ' graded.
                If o.SoComAvaliacao AndAlso Not temNota Then Continue For
                Dim r = dt.NewRow()
                r("PK_Disciplina") = id : r("Ordem") = Db.I(d, "ordem") : r("Disciplina") = Db.Str(d, "nome") : r("Abreviatura") = Db.Str(d, "abrev")
                ' Nota mirrors Avaliacao; FormataNotas rewrites the two together.
                r("Avaliacao") = If(temNota, notas(k), "") : r("Nota") = r("Avaliacao")
                r("CF") = If(cfs.ContainsKey(k), cfs(k), "")
                ' The synthesis text and the qualitative grade come from the same
                ' apreciacaodisciplina row.
                r("SinteseDescritiva") = If(s Is Nothing, "", Db.Str(s, "texto"))
                r("Avaliacao_Qualitativa") = If(s Is Nothing, "", Db.Str(s, "qualitativa"))
                ' Each parameter of the subject becomes "domain: grade", joined with "; ". Two
                ' parameters give, for example, "Oralidade: B; Escrita: S".
                r("Parametros") = If(dominios Is Nothing, "", String.Join("; ", dominios.Rows.Cast(Of DataRow)().Where(Function(x) Db.I(x, "fk_disciplina") = id) _
                                                                  .Select(Function(x) Db.Str(x, "dominio") & ": " & Db.Str(x, "nota"))))
                Dim au = aulas.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.I(x, "fk_disciplina") = id)
                Dim su = If(sumarios Is Nothing, Nothing, sumarios.Rows.Cast(Of DataRow)().FirstOrDefault(Function(x) Db.I(x, "fk_disciplina") = id))
                ' Given lessons come only from the source chosen by AulasPelosSumarios, never a
                ' mix. A subject missing from that source gives 0.
                Dim dadas = If(o.AulasPelosSumarios, If(su Is Nothing, 0, CInt(su("dadas"))), If(au Is Nothing, 0, CInt(au("dadas"))))
                ' Without an aulasturma row, planned equals given; for example, 12 lessons counted
                ' from summaries show 12 planned.
                r("A_Previstas") = If(au Is Nothing, dadas, CInt(au("previstas")))
                r("A_Dadas") = dadas
                ' Attended is given minus all absences, floored at zero. For example, 30 given
                ' with 2 justified and 3 unjustified absences gives 25; 3 given with 5 absences
                ' gives 0 rather than -2.
                r("A_Assistidas") = Math.Max(0, dadas - f(0) - f(1))
                r("F_Justificadas") = f(0) : r("F_InJustificadas") = f(1) : r("F_Total") = f(0) + f(1)
                ' The enrolment's annotation text is repeated on each subject row.
                r("Averbamento") = If(averb.ContainsKey(o.PkMatricula), averb(o.PkMatricula), "")
                r("Alinea") = alineas
                ' The student header is copied onto each row, so the report can print it from any
                ' row.
                r("NomeAluno") = Db.Str(a, "nome") : r("Numero") = Db.I(a, "numero") : r("Processo") = Db.I(a, "processo")
                ' Periodo holds the classic period number, also when the sheet was built for a
                ' moment.
                r("Ano") = Db.Str(a, "ano") : r("Turma") = Db.Str(a, "turma") : r("Periodo") = CStr(o.Periodo)
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>Grades with decimals shown with a comma (Angola), integers otherwise.</summary>
        Friend Sub FormataNotas(dt As DataTable, decimais As Boolean)
            ' Rewrites the grade of each row in place. Nothing else in the table changes.
            For Each r As DataRow In dt.Rows
                Dim v As Double
                ' Rows built by Ficha always hold a string here, never DBNull.
                Dim n = CStr(r("Avaliacao"))
                ' The comma is turned into a point before parsing with the invariant culture, so
                ' "13,46" and "13.46" both give 13.46. Grades that are not numbers, such as "Bom",
                ' fail the parse and are left as they are.
                If Double.TryParse(n.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, v) Then
                    ' With decimals, the pt-PT culture prints one decimal with a comma: 13.46
                    ' becomes "13,5". Otherwise the value is rounded half away from zero: 12.5
                    ' becomes "13" and 13.46 becomes "13".
                    r("Avaliacao") = If(decimais, v.ToString("0.0", Globalization.CultureInfo.GetCultureInfo("pt-PT")), Math.Round(v, MidpointRounding.AwayFromZero).ToString())
                    r("Nota") = r("Avaliacao")
                End If
            Next
        End Sub

    End Module

    ''' <summary>Descriptive evaluation record of a student in a term (EB003).</summary>
    Partial Public Class EB003

        ''' <summary>The record of the enrolment in the term; comSinteses keeps the subjects without grade; notasDecimais shows grades with one decimal.</summary>
        Public Function Listar(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                               comSinteses As Boolean, notasDecimais As Boolean, comCF As Boolean, comAlineas As Boolean) As DataTable
            ' Classic term, final (not interim) evaluation.
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            ' CF is shown only from the third term on. Leaving out syntheses means keeping only
            ' subjects with a grade.
            o.ComCF = comCF AndAlso periodo >= 3 : o.SoComAvaliacao = Not comSinteses
            Dim dt = FichaAluno.Ficha(o)
            ' Grades are formatted only after Ficha has filled Avaliacao and Nota.
            FichaAluno.FormataNotas(dt, notasDecimais)
            Return dt
        End Function

    End Class

    ''' <summary>Interim descriptive evaluation record (EB003A).</summary>
    Partial Public Class EB003A

        Public Function Listar(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean, comAlineas As Boolean) As DataTable
            ' Interim sheet: the term ends at its interim date and only interim syntheses match.
            ' Option-group subjects are still kept only when they have a grade, a synthesis or
            ' absences.
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, True)
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>Evaluation record of a student (EB056 family).</summary>
    Partial Public Class EB056

        Public Function Listar(isSecundario As Boolean, pkTurma As Integer, pkMatricula As Integer, periodo As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                               comAlineasFaltas As Boolean, comNotasInternas As Boolean, comAlineas As Boolean, dataTermo As Date, dataMaxSituacao As Date) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            ' The caller's date replaces the term end as given, so absences and summaries are
            ' counted up to it.
            o.Termo = dataTermo
            ' CF appears when internal grades are asked for, or in the third term of secondary
            ' education.
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.ComCF = comNotasInternas OrElse (isSecundario AndAlso periodo >= 3)
            Return FichaAluno.Ficha(o)
        End Function

        ''' <summary>The interim record of a term.</summary>
        Public Function ListarA(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean, comAlineas As Boolean) As DataTable
            ' Interim counterpart of Listar, with no CF and no grade-only filter.
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, True)
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return FichaAluno.Ficha(o)
        End Function

        ''' <summary>The final record of the year (3rd term, with the final grades); only graded subjects for special-education levels.</summary>
        Public Function ListarEX(isNivelEE As Boolean, pkTurma As Integer, pkMatricula As Integer, calculaAulasPelosSumarios As Boolean, acores As Boolean, comAlineas As Boolean, comParametros As Boolean) As DataTable
            ' The final sheet is built on the third term: its grades, its syntheses and its period
            ' in aulasturma.
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, 3, False)
            ' The start is moved back to the start of term 1 of the class's year, so absences and
            ' summaries cover the whole year up to the end of term 3.
            Dim inicioAno = FichaAluno.DatasPeriodo(o.PkTurma, 1, False)(0)
            o.Inicio = inicioAno
            ' CF is always included here. Special-education levels keep only graded subjects.
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.ComCF = True : o.SoComAvaliacao = isNivelEE
            Return FichaAluno.Ficha(o)
        End Function

        ''' <summary>The record of the basic levels, absences up to dataTermo.</summary>
        Public Function Listar_Basico(pkTurma As Integer, pkMatricula As Integer, periodo As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                                      comAlineasFaltas As Boolean, comAlineas As Boolean, dataTermo As Date) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            ' As in Listar, the caller's dataTermo replaces the term end without any test.
            o.Termo = dataTermo
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>Evaluation record for the guardian (EB060 family).</summary>
    Partial Public Class EB060

        Public Function Listar(anoLetivo As Integer, pkTurma As Integer, pkMatricula As Integer, periodo As Integer, calculaAulasPelosSumarios As Boolean, comSinteses As Boolean, comAlineas As Boolean) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            ' CF from the third term; without syntheses, only graded subjects.
            o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.SoComAvaliacao = Not comSinteses : o.ComCF = periodo >= 3
            Return FichaAluno.Ficha(o)
        End Function

        ''' <summary>The interim record (fkNivel: the level of the enrolment, only graded subjects for special education, nivel 0).</summary>
        Public Function ListarA(pkTurma As Integer, pkMatricula As Integer, fkNivel As Integer, periodo As Integer, calculaAulasPelosSumarios As Boolean, comAlineas As Boolean) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, True)
            ' fkNivel does not take part in building this sheet.
            o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return FichaAluno.Ficha(o)
        End Function

        ''' <summary>The interim record with the lessons planned, given and attended.</summary>
        Public Function ListarC(pkTurma As Integer, pkMatricula As Integer, fkNivel As Integer, periodo As Integer, calculaAulasPelosSumarios As Boolean, comAlineas As Boolean) As DataTable
            ' Gives the same table as ListarA for the same arguments.
            Return ListarA(pkTurma, pkMatricula, fkNivel, periodo, calculaAulasPelosSumarios, comAlineas)
        End Function

    End Class

    ''' <summary>Record of the term for the guardian (EB061 family).</summary>
    Partial Public Class EB061

        Public Function Listar(pkMatricula As Integer, periodo As Integer, pkTurma As Integer, usaSumarios As Boolean, acores As Boolean, comEncarregado As Boolean, comSinteses As Boolean, comAlineas As Boolean) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, False)
            ' Same rows as the guardian sheet of EB060, with the guardian's columns added after
            ' Ficha.
            o.AulasPelosSumarios = usaSumarios : o.ComAlineas = comAlineas : o.SoComAvaliacao = Not comSinteses : o.ComCF = periodo >= 3
            Return ComEncarregadoEducacao(FichaAluno.Ficha(o), pkMatricula)
        End Function

        Public Function ListarA(pkMatricula As Integer, fkNivel As Integer, periodo As Integer, pkTurma As Integer, usaSumarios As Boolean, comAlineas As Boolean) As DataTable
            Dim o = FichaAluno.NovasOpcoes(pkMatricula, pkTurma, periodo, True)
            o.AulasPelosSumarios = usaSumarios : o.ComAlineas = comAlineas
            ' The guardian columns are added to the interim table in the same way.
            Return ComEncarregadoEducacao(FichaAluno.Ficha(o), pkMatricula)
        End Function

        ''' <summary>Adds the guardian of the enrolment (Fk_EncarregadoEducacao, RepresentanteDosPais, ContactoEE) to every row.</summary>
        Friend Shared Function ComEncarregadoEducacao(dt As DataTable, pkMatricula As Integer) As DataTable
            ' The contact is the mobile number when it is not empty, or else the landline. With no
            ' guardian linked to the enrolment, the query returns no row.
            Dim ee = Db.Q("SELECT e.pk_encarregadoeducacao, coalesce(e.nome, '') AS nome, coalesce(nullif(e.telemovel, ''), e.telefone, '') AS contacto " &
                          "FROM matricula m JOIN encarregadoeducacao e ON e.pk_encarregadoeducacao = m.fk_encarregadoeducacao WHERE m.pk_matricula = @m", "m", pkMatricula)
            ' The columns are added to the table passed in, and that same table is returned.
            ' DataTable rejects a column name that already exists, so this must run once per
            ' table.
            dt.Columns.Add("Fk_EncarregadoEducacao", GetType(Integer)) : dt.Columns.Add("RepresentanteDosPais", GetType(String)) : dt.Columns.Add("ContactoEE", GetType(String))
            For Each r As DataRow In dt.Rows
                ' Without a guardian, the rows get 0 and empty texts rather than DBNull.
                If ee.Rows.Count = 0 Then
                    r("Fk_EncarregadoEducacao") = 0 : r("RepresentanteDosPais") = "" : r("ContactoEE") = ""
                Else
                    r("Fk_EncarregadoEducacao") = Db.I(ee.Rows(0), "pk_encarregadoeducacao") : r("RepresentanteDosPais") = Db.Str(ee.Rows(0), "nome") : r("ContactoEE") = Db.Str(ee.Rows(0), "contacto")
                End If
            Next
            Return dt
        End Function

        ''' <summary>The school year of the student: his year in the class (fk_anonaturma), else the class's year.</summary>
        Public Shared Function DaAnoAluno(matricula As InovarDal.DALENSINOBASICO.Matricula) As String
            ' Same year rule as the header in Ficha, but it follows the enrolment's own class.
            Dim o = Db.S("SELECT coalesce(a.designacao, '') FROM matricula m LEFT JOIN turma t ON t.pk_turma = m.fk_turma " &
                         "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) WHERE m.pk_matricula = @m", "m", matricula.Pk_Matricula)
            ' An empty result becomes "", so callers never receive Nothing.
            Return If(o Is Nothing, "", CStr(o))
        End Function

    End Class

End Namespace

Namespace InovarServices.Semestres.Relatorios

    ''' <summary>EB003 for an evaluation moment (semesters).</summary>
    Partial Public Class EB003

        Public Function Listar(pkMatricula As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean,
                               comSinteses As Boolean, notasDecimais As Boolean, comCF As Boolean, comAlineas As Boolean) As DataTable
            ' The dates come from the moment itself; with no moment, the sheet falls back to
            ' classic term 1.
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momento, False)
            ' Unlike the classic EB003, CF follows the flag alone, without a period test.
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.ComCF = comCF : o.SoComAvaliacao = Not comSinteses
            Dim dt = EnsinoBasico.Impressao.FichaAluno.Ficha(o)
            ' Formatting runs after Ficha, exactly as in the classic EB003.
            EnsinoBasico.Impressao.FichaAluno.FormataNotas(dt, notasDecimais)
            Return dt
        End Function

    End Class

    ''' <summary>EB003A for an interim moment.</summary>
    Partial Public Class EB003a

        Public Function Listar(pkMatricula As Integer, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo, pkTurma As Integer, calculaAulasPelosSumarios As Boolean, comParametros As Boolean, comAlineas As Boolean) As DataTable
            ' Interim moment: the caller's moment supplies the dates, and the interim flag selects
            ' the interim syntheses.
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momentoIntercalar, True)
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>EB056 for an evaluation moment.</summary>
    Partial Public Class EB056

        Public Function Listar(isSecundario As Boolean, pkTurma As Integer, pkMatricula As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, calculaAulasPelosSumarios As Boolean,
                               comParametros As Boolean, comAlineasFaltas As Boolean, comNotasInternas As Boolean, comAlineas As Boolean, dataTermo As Date) As DataTable
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momento, False)
            ' The moment's end is replaced only by a real date; a dataTermo of Date.MinValue keeps
            ' the moment's end.
            If dataTermo > Date.MinValue Then o.Termo = dataTermo
            ' CF follows comNotasInternas alone.
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.ComCF = comNotasInternas
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>Interim EB056 for an interim moment.</summary>
    Partial Public Class EB056a

        Public Function ListarSemestres(pkTurma As Integer, pkMatricula As Integer, idAluno As Integer, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                                        calculaAulasPelosSumarios As Boolean, comParametros As Boolean, comAlineas As Boolean) As DataTable
            ' idAluno does not take part; the enrolment alone identifies the pupil.
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momentoIntercalar, True)
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>Final EB056 of a year organised in semesters: the last semester of the class's year.</summary>
    Partial Public Class EB056ex

        Public Function ListarEX(isNivelEE As Boolean, pkTurma As Integer, pkMatricula As Integer, calculaAulasPelosSumarios As Boolean, acores As Boolean, comAlineas As Boolean, comParametros As Boolean) As DataTable
            ' When the class has no final moment, NovasOpcoes receives Nothing and builds the
            ' sheet on classic term 1.
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, UltimoMomento(pkTurma), False)
            ' The start is moved back to the start of classic term 1 from anolectivo, so absences
            ' and summaries span the year up to the last moment's end.
            o.Inicio = EnsinoBasico.Impressao.FichaAluno.DatasPeriodo(o.PkTurma, 1, False)(0)
            o.ComParametros = comParametros : o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.ComCF = True : o.SoComAvaliacao = isNivelEE
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

        ''' <summary>The last (non-interim) evaluation moment of the class's school year.</summary>
        Friend Shared Function UltimoMomento(pkTurma As Integer) As InovarDal.IdentOrmModel.OrganizacaoPeriodo
            ' Only organisations marked available for the class's school year, and only
            ' non-interim moments, are considered. The moment with the latest start wins, and a
            ' null classic period counts as 3.
            Dim dt = Db.Q("SELECT op.pk_organizacaoperiodo, op.inicio, op.fim, op.temdatafim, coalesce(op.periodoclassico, 3) AS periodoclassico FROM turma t " &
                          "JOIN organizacao o ON o.anoletivo = t.anolectivo AND o.disponivel JOIN organizacaoperiodo op ON op.fk_organizacao = o.pk_organizacao AND NOT op.intercalar " &
                          "WHERE t.pk_turma = @t ORDER BY op.inicio DESC LIMIT 1", "t", pkTurma)
            ' Nothing tells NovasOpcoes to use its term-1 fallback.
            If dt.Rows.Count = 0 Then Return Nothing
            Dim r = dt.Rows(0)
            ' Only the fields NovasOpcoes reads are filled in.
            Return New InovarDal.IdentOrmModel.OrganizacaoPeriodo With {.Id = Db.I(r, "pk_organizacaoperiodo"), .Inicio = Db.D(r, "inicio"), .Fim = Db.D(r, "fim"),
                                                                       .TemDataFim = Db.B(r, "temdatafim"), .PeriodoClassico = Db.I(r, "periodoclassico")}
        End Function

    End Class

    ''' <summary>EB060 for an evaluation moment.</summary>
    Partial Public Class EB060

        Public Function Listar(anoLetivo As Integer, pkTurma As Integer, pkMatricula As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, calculaAulasPelosSumarios As Boolean,
                               comSinteses As Boolean, comAlineas As Boolean) As DataTable
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momento, False)
            ' CF is left off for this sheet; without syntheses, only graded subjects are kept.
            o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas : o.SoComAvaliacao = Not comSinteses
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>Interim EB060 for an interim moment.</summary>
    Partial Public Class EB060a

        Public Function ListarA(pkTurma As Integer, pkMatricula As Integer, fkNivel As Integer, calculaAulasPelosSumarios As Boolean, comAlineas As Boolean, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As DataTable
            ' fkNivel does not take part in building this sheet.
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momentoIntercalar, True)
            o.AulasPelosSumarios = calculaAulasPelosSumarios : o.ComAlineas = comAlineas
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>Final record of the year (EB060 Ex) for an evaluation moment.</summary>
    Partial Public Class EB060ex

        Public Function EB060Ex(pkMatricula As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, acores As Boolean, comAlineas As Boolean) As DataTable
            ' A class of 0 makes NovasOpcoes read the class from the enrolment.
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, 0, momento, False)
            ' Final sheet of the moment with CF. The dates are those of the moment only, not the
            ' whole year.
            o.ComAlineas = comAlineas : o.ComCF = True
            Return EnsinoBasico.Impressao.FichaAluno.Ficha(o)
        End Function

    End Class

    ''' <summary>EB061 for an evaluation moment.</summary>
    Partial Public Class EB061

        Public Function Listar(pkMatricula As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, pkTurma As Integer, usaSumarios As Boolean, acores As Boolean,
                               comEncarregado As Boolean, comSinteses As Boolean, comAlineas As Boolean) As DataTable
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momento, False)
            ' CF is left off; without syntheses, only graded subjects are kept.
            o.AulasPelosSumarios = usaSumarios : o.ComAlineas = comAlineas : o.SoComAvaliacao = Not comSinteses
            ' The guardian columns come from the classic EB061 helper, so both sheet families have
            ' the same schema.
            Return EnsinoBasico.Impressao.EB061.ComEncarregadoEducacao(EnsinoBasico.Impressao.FichaAluno.Ficha(o), pkMatricula)
        End Function

    End Class

    ''' <summary>Interim EB061 for an interim moment.</summary>
    Partial Public Class EB061a

        Public Function ListarA(pkMatricula As Integer, fkNivel As Integer, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo, pkTurma As Integer, usaSumarios As Boolean, comAlineas As Boolean) As DataTable
            Dim o = EnsinoBasico.Impressao.FichaAluno.NovasOpcoes(pkMatricula, pkTurma, momentoIntercalar, True)
            o.AulasPelosSumarios = usaSumarios : o.ComAlineas = comAlineas
            ' Interim moment sheet with the guardian columns added in the same way.
            Return EnsinoBasico.Impressao.EB061.ComEncarregadoEducacao(EnsinoBasico.Impressao.FichaAluno.Ficha(o), pkMatricula)
        End Function

    End Class

End Namespace
