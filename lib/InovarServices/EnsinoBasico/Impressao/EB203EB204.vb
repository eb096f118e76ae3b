Imports InovarMais.Core.Shared
Imports Coluna = Relatorios.Alunos.EB203_FaltasPorMotivo.Coluna

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>
    ''' The students' absences by kind (EB203): for each class, one row per student (number and
    ''' name) with the lesson times missed between the dates of each kind of absence (tipofaltaaluno,
    ''' or justified/unjustified when the absence has no kind), and, when asked, the absences to
    ''' support lessons (faltaapoio) and to non-teaching activities; the total last.
    ''' </summary>
    Public Class EB203

        ''' <summary>The class of a basic-education class, as one table (the book of EB205 adds one page per table).</summary>
        Public Function GetDados_Alunos_PlanoTurma(pkTurma As Integer, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasANL As Boolean,
                                                   ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean, apenasFaltasDaTurma As Boolean) As IEnumerable(Of Tuple(Of List(Of Coluna), DataTable))
            ' Wraps the one class table in an array so that callers built for several tables, one
            ' page each, treat a single class the same way. Passing False makes Tabela read the
            ' regular matricula and faltaaluno tables.
            Return {Tabela(pkTurma, False, dataInicio, dataTermo, comFaltasApoio, comFaltasANL, ordenarAlfabeticamente, numPautaProcesso, apenasFaltasDaTurma)}
        End Function

        ''' <summary>The same for a vocational class (its enrolments and absences of the vocational schema).</summary>
        Public Function GetDados_Profissional_PlanoTurma(pkTurma As Integer, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasANL As Boolean,
                                                         ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean, anoCurricular123 As Boolean, apenasFaltasDaTurma As Boolean) As IEnumerable(Of Tuple(Of List(Of Coluna), DataTable))
            ' Passing True makes Tabela put the "profissional." schema before its matricula and
            ' turma tables and count the vocational absence tables instead of faltaaluno.
            Return {Tabela(pkTurma, True, dataInicio, dataTermo, comFaltasApoio, comFaltasANL, ordenarAlfabeticamente, numPautaProcesso, apenasFaltasDaTurma)}
        End Function

        ''' <summary>
        ''' Builds the regular class's table and exports it through Relatorio in the chosen format.
        ''' The same two dates filter the absences and fill the Periodo text.
        ''' </summary>
        Public Function Imprime_Alunos(pkTurma As Integer, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasANL As Boolean,
                                       ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean, apenasFaltasDaTurma As Boolean, formato As DownloadContentType) As Byte()
            Return Relatorio({Tabela(pkTurma, False, dataInicio, dataTermo, comFaltasApoio, comFaltasANL, ordenarAlfabeticamente, numPautaProcesso, apenasFaltasDaTurma)}, dataInicio, dataTermo, formato)
        End Function

        ''' <summary>
        ''' Builds the vocational class's table and exports it in the chosen format, with the dates
        ''' serving as both the filter and the Periodo text.
        ''' </summary>
        Public Function Imprime_Profissional(pkTurma As Integer, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasANL As Boolean,
                                             ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean, anoCurricular123 As Boolean, apenasFaltasDaTurma As Boolean, formato As DownloadContentType) As Byte()
            Return Relatorio({Tabela(pkTurma, True, dataInicio, dataTermo, comFaltasApoio, comFaltasANL, ordenarAlfabeticamente, numPautaProcesso, apenasFaltasDaTurma)}, dataInicio, dataTermo, formato)
        End Function

        ''' <summary>EB203b: the classes chosen, by modality, one table each in one document.</summary>
        Public Function Imprime_ParaTurmas(turmas As Dictionary(Of ModalidadeDeEnsino, IEnumerable(Of Integer)), anoLetivo As String, dataInicio As Date, dataTermo As Date,
                                           comFaltasApoio As Boolean, comFaltasANL As Boolean, anoCurricular123 As Boolean, apenasFaltasDaTurma As Boolean, formato As DownloadContentType) As Byte()
            ' Relatorio adds the tables in the order they are collected here: the dictionary's
            ' enumeration order, then each modality's class list. That order becomes the order of
            ' the tables in the document.
            Dim tabelas As New List(Of Tuple(Of List(Of Coluna), DataTable))
            For Each kv In turmas
                For Each t In kv.Value
                    ' Only the Profissional key selects the vocational schema, and every other
                    ' modality is read as a regular class. Both sort flags are False here, so rows
                    ' are ordered by class number, then name, and the Numero column shows the
                    ' class number.
                    tabelas.Add(Tabela(t, kv.Key = ModalidadeDeEnsino.Profissional, dataInicio, dataTermo, comFaltasApoio, comFaltasANL, False, False, apenasFaltasDaTurma))
                Next
            Next
            ' An empty dictionary, or one whose lists are empty, reaches Relatorio with no tables,
            ' so only the Periodo parameter is set.
            Return Relatorio(tabelas, dataInicio, dataTermo, formato)
        End Function

        ''' <summary>EB203b with no class chosen: every class of the school year, basic then vocational.</summary>
        Public Function Imprime_ParaTurmasDoAno(anoLetivo As Integer, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasANL As Boolean,
                                                anoCurricular123 As Boolean, apenasFaltasDaTurma As Boolean, formato As DownloadContentType) As Byte()
            ' Each modality's classes are ordered by designacao within its list. The basic entry
            ' is inserted first, and Imprime_ParaTurmas then walks the dictionary in its
            ' enumeration order.
            Dim turmas As New Dictionary(Of ModalidadeDeEnsino, IEnumerable(Of Integer))
            turmas(ModalidadeDeEnsino.EnsinoBasico) = Db.Ints("SELECT pk_turma FROM turma WHERE anolectivo = @a ORDER BY designacao", "a", anoLetivo)
            turmas(ModalidadeDeEnsino.Profissional) = Db.Ints("SELECT pk_turma FROM profissional.turma WHERE anolectivo = @a ORDER BY designacao", "a", anoLetivo)
            Return Imprime_ParaTurmas(turmas, anoLetivo.ToString(), dataInicio, dataTermo, comFaltasApoio, comFaltasANL, anoCurricular123, apenasFaltasDaTurma, formato)
        End Function

        ''' <summary>
        ''' Creates an unsaved Telerik report and sets a single Periodo text parameter, formatted
        ''' "dd-MM-yyyy a dd-MM-yyyy" from the two dates. It adds each DataTable through
        ''' RelatorioTelerik.Tabela, then returns the exported bytes.
        ''' </summary>
        Private Function Relatorio(tabelas As IEnumerable(Of Tuple(Of List(Of Coluna), DataTable)), dataInicio As Date, dataTermo As Date, formato As DownloadContentType) As Byte()
            Dim rpt As New Telerik.Reporting.Report() With {.Name = "EB203", .DocumentName = "Faltas por motivo"}
            rpt.ReportParameters.Add("Periodo", Telerik.Reporting.ReportParameterType.String, dataInicio.ToString("dd-MM-yyyy") & " a " & dataTermo.ToString("dd-MM-yyyy"))
            For Each t In tabelas
                ' The table's name is passed with the table. Tabela sets that name to the class's
                ' display name.
                RelatorioTelerik.Tabela(rpt, t.Item2.TableName, t.Item2)
            Next
            Return RelatorioTelerik.Exporta(rpt, formato)
        End Function

        ''' <summary>
        ''' Reads the class's enrolments and then the absences of its students, using one query
        ''' whose shape depends on the schema. For regular classes it can merge in support and
        ''' non-teaching absence counts. Each distinct motivo found becomes an integer column. The
        ''' table gets one row per enrolment with the times per motivo and their Total, and it is
        ''' returned with one Coluna per motivo.
        ''' </summary>
        Private Function Tabela(pkTurma As Integer, profissional As Boolean, dataInicio As Date, dataTermo As Date, comFaltasApoio As Boolean, comFaltasANL As Boolean,
                                ordenarAlfabeticamente As Boolean, numPautaProcesso As Boolean, apenasFaltasDaTurma As Boolean) As Tuple(Of List(Of Coluna), DataTable)
            ' For regular classes nothing is put before the table names. For vocational classes
            ' this prefix sends the enrolment and class queries to the profissional schema.
            Dim e = If(profissional, "profissional.", "")
            ' A vocational class shows its bare designacao, or an empty string when no row is
            ' found. A regular class gets its name with the year from TurmaService. This name
            ' becomes the DataTable's name and the Turma cell of every row.
            Dim nomeTurma = If(profissional, CStr(If(Db.S("SELECT designacao FROM profissional.turma WHERE pk_turma = @t", "t", pkTurma), "")), New TurmaService().DaNomeTurmaComAno(pkTurma, True))
            ' Returns one row per enrolment in the class. A missing class number or process number
            ' becomes 0 and a missing name becomes an empty string, so the sorts and the integer
            ' columns below never see nulls.
            Dim alunos = Db.Q("SELECT m.pk_matricula, m.fk_aluno, coalesce(m.numeroordemturma, 0) AS numero, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome " &
                              "FROM " & e & "matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t", "t", pkTurma).Rows.Cast(Of DataRow)()
            ' The alphabetical mode sorts by name only. Otherwise rows sort by class number and
            ' then by name, so students without a number (0) come first. ToList fixes the order
            ' once for every later pass over alunos.
            alunos = If(ordenarAlfabeticamente, alunos.OrderBy(Function(r) Db.Str(r, "nome")), alunos.OrderBy(Function(r) Db.I(r, "numero")).ThenBy(Function(r) Db.Str(r, "nome"))).ToList()
            ' The enrolment ids are used when apenasFaltasDaTurma restricts absences to this
            ' class's enrolments. The student ids let absences from the students' other enrolments
            ' count when that flag is off.
            Dim matriculas = Db.Arr(alunos.Select(Function(r) Db.I(r, "pk_matricula")))
            Dim idsAlunos = Db.Arr(alunos.Select(Function(r) Db.I(r, "fk_aluno")))
            ' The class's school year, or 0 when it is null. Only the regular query uses it, to
            ' keep absences recorded under classes of the same year.
            Dim ano = Db.Int("SELECT coalesce(anolectivo, 0) FROM " & e & "turma WHERE pk_turma = @t", "t", pkTurma)
            ' (aluno, motivo, tempos)
            Dim faltas As DataTable
            ' Each tempotipofalta row counts as one lesson time. A row with no type, or with an
            ' empty description, groups under 'Falta'. The absence date is cast to a date, so a
            ' time of day on the last day does not exclude it.
            If profissional Then
                faltas = Db.Q("SELECT m.fk_aluno, coalesce(nullif(tf.descricao, ''), 'Falta') AS motivo, count(*)::int AS tempos FROM profissional.tempotipofalta ttf " &
                              "JOIN profissional.linhamatriculafalta lf ON lf.pk_linhamatriculafalta = ttf.fk_linhamatriculafalta " &
                              "JOIN profissional.linhamatricula lm ON lm.pk_linhamatricula = lf.fk_linhamatricula JOIN profissional.matricula m ON m.pk_matricula = lm.fk_matricula " &
                              "LEFT JOIN profissional.tipofalta tf ON tf.pk_tipofalta = ttf.fk_tipofalta " &
                              "WHERE m.fk_aluno = ANY(@a) AND (NOT @so OR m.pk_matricula = ANY(@m)) AND lf.datafalta::date BETWEEN @i AND @f GROUP BY 1, 2",
                              "a", idsAlunos, "so", apenasFaltasDaTurma, "m", matriculas, "i", dataInicio.Date, "f", dataTermo.Date)
            Else
                ' The motivo is the kind's description. With no kind it is Justificada or
                ' Injustificada from the flag, and a null flag counts as unjustified. Times are
                ' summed, with a null tempos counting as 1. For example, a justified untyped
                ' absence of 2 times and an unjustified one with null tempos give Justificada 2
                ' and Injustificada 1.
                faltas = Db.Q("SELECT m.fk_aluno, coalesce(tf.descricao, CASE WHEN coalesce(f.justificada, false) THEN 'Justificada' ELSE 'Injustificada' END) AS motivo, " &
                              "sum(coalesce(f.tempos, 1))::int AS tempos FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula " &
                              "JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN tipofaltaaluno tf ON tf.pk_tipofaltaaluno = f.fk_tipofalta " &
                              "WHERE m.fk_aluno = ANY(@a) AND (NOT @so OR m.pk_matricula = ANY(@m)) AND t.anolectivo = @y AND f.data BETWEEN @i AND @f GROUP BY 1, 2",
                              "a", idsAlunos, "so", apenasFaltasDaTurma, "m", matriculas, "y", ano, "i", dataInicio.Date, "f", dataTermo.Date)
            End If
            ' Each faltaapoio row counts as one time under 'Apoio', dated by its support summary.
            ' Vocational classes never get these rows, even when they are asked for.
            If comFaltasApoio AndAlso Not profissional Then
                ' The merged rows have the same fk_aluno, motivo and tempos columns, so the
                ' per-student sums below add them in like any other motivo.
                faltas.Merge(Db.Q("SELECT m.fk_aluno, 'Apoio' AS motivo, count(*)::int AS tempos FROM faltaapoio fa JOIN sumarioapoio s ON s.pk_sumarioapoio = fa.fk_sumarioapoio " &
                                  "JOIN matricula m ON m.pk_matricula = fa.fk_matricula WHERE m.fk_aluno = ANY(@a) AND (NOT @so OR m.pk_matricula = ANY(@m)) AND s.data BETWEEN @i AND @f GROUP BY 1, 2",
                                  "a", idsAlunos, "so", apenasFaltasDaTurma, "m", matriculas, "i", dataInicio.Date, "f", dataTermo.Date))
            End If
            If comFaltasANL AndAlso Not profissional Then
                ' The student comes from the absence itself, or from its enrolment when that is
                ' null. Unlike the other queries, this one has no apenasFaltasDaTurma condition,
                ' so it counts such absences from any enrolment.
                faltas.Merge(Db.Q("SELECT coalesce(f.fk_aluno, m.fk_aluno) AS fk_aluno, 'Atividades não letivas' AS motivo, count(*)::int AS tempos FROM alunofaltaactividadenaolectiva f " &
                                  "JOIN sumarioactividadenaolectiva s ON s.pk_sumarioactividadenaolectiva = f.fk_sumarioactividadenaolectiva LEFT JOIN matricula m ON m.pk_matricula = f.fk_matricula " &
                                  "WHERE coalesce(f.fk_aluno, m.fk_aluno) = ANY(@a) AND s.data::date BETWEEN @i AND @f GROUP BY 1, 2",
                                  "a", idsAlunos, "i", dataInicio.Date, "f", dataTermo.Date))
            End If
            ' Only motivos with at least one absence in the period get a column, so the columns
            ' vary from class to class. A class with no absences has only Turma, Numero, Nome and
            ' Total.
            Dim motivos = faltas.Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "motivo")).Distinct().OrderBy(Function(m) m).ToList()
            Dim colunas = motivos.Select(Function(m) New Coluna With {.Titulo = m}).ToList()
            Dim dt As New DataTable(nomeTurma)
            dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            For Each m In motivos
                ' The motivo text itself is the column name. Both the row filling below and the
                ' report read the values by that text.
                dt.Columns.Add(m, GetType(Integer))
            Next
            dt.Columns.Add("Total", GetType(Integer))
            For Each a In alunos
                Dim linha = dt.NewRow()
                linha("Turma") = nomeTurma
                ' numPautaProcesso shows the process number instead of the class number. The row
                ' order set above still follows the class number.
                linha("Numero") = If(numPautaProcesso, Db.I(a, "processo"), Db.I(a, "numero"))
                linha("Nome") = Db.Str(a, "nome")
                Dim total = 0
                For Each m In motivos
                    ' Scans every absence row for each student and motivo. A combination with no
                    ' rows sums to 0, so every cell is filled. For example, Apoio 3 and
                    ' Injustificada 2 give those two cells, 0 elsewhere, and a Total of 5.
                    Dim n = faltas.Rows.Cast(Of DataRow)().Where(Function(r) Db.I(r, "fk_aluno") = Db.I(a, "fk_aluno") AndAlso Db.Str(r, "motivo") = m).Sum(Function(r) Db.I(r, "tempos"))
                    linha(m) = n
                    total += n
                Next
                ' The Total includes the Apoio and non-teaching columns whenever they were merged
                ' in.
                linha("Total") = total
                dt.Rows.Add(linha)
            Next
            ' The Coluna titles follow the same sorted order as the motivo columns of the table.
            Return Tuple.Create(colunas, dt)
        End Function

    End Class

    ''' <summary>
    ''' The count of lesson summaries by teacher (EB204) between two dates, as a workbook: one row per
    ''' teacher (and class, with detalhes por turma) with the lesson times summarised, or the hours
    ''' (the summed length of the timetable lines) when valoresEmHoras.
    ''' </summary>
    Public Class EB204

        ''' <summary>
        ''' Groups summaries by teacher name and, with incluiTurmas, by class. Without classes,
        ''' fk_turma is the constant 0, so each teacher gets one row. Tempos counts summaries. Horas
        ''' sums timetable line lengths only where both times match H:MM or HH:MM; other lines add
        ''' nothing. For example, 08:15–09:05 gives 3000 s / 3600 = 0.8333 h. Summaries with no
        ''' teacher group under an empty name.
        ''' </summary>
        Public Function Print(dataInicio As Date, dataTermo As Date, incluiTurmas As Boolean, valoresEmHoras As Boolean) As Byte()
            Dim linhas = Db.Q("SELECT coalesce(p.nome, '') AS professor, " & If(incluiTurmas, "coalesce(h.fk_turma, 0)", "0") & " AS fk_turma, count(*)::int AS tempos, " &
                              "coalesce(sum(CASE WHEN h.horainicio ~ '^\d{1,2}:\d{2}$' AND h.horatermo ~ '^\d{1,2}:\d{2}$' " &
                              "THEN extract(epoch FROM (h.horatermo::time - h.horainicio::time)) / 3600.0 END), 0)::float8 AS horas " &
                              "FROM sumario s LEFT JOIN horario h ON h.pk_horario = s.fk_horario LEFT JOIN professor p ON p.pk_professor = s.fk_professor " &
                              "WHERE s.data::date BETWEEN @i AND @f GROUP BY 1, 2 ORDER BY 1, 2", "i", dataInicio.Date, "f", dataTermo.Date)
            Dim dt As New DataTable("EB204")
            dt.Columns.Add("Docente", GetType(String))
            If incluiTurmas Then dt.Columns.Add("Turma", GetType(String))
            dt.Columns.Add(If(valoresEmHoras, "Horas", "Tempos"), If(valoresEmHoras, GetType(Double), GetType(Integer)))
            Dim ts As New TurmaService
            For Each r As DataRow In linhas.Rows
                Dim linha = dt.NewRow()
                linha("Docente") = Db.Str(r, "professor")
                ' Class 0, meaning no timetable line or no class on it, shows an empty name. Any
                ' other class is looked up with its year, once per row.
                If incluiTurmas Then linha("Turma") = If(Db.I(r, "fk_turma") = 0, "", ts.DaNomeTurmaComAno(Db.I(r, "fk_turma"), True))
                ' Hours are rounded to two places only after the SQL sum, so 0.8333 becomes 0.83
                ' for that row.
                If valoresEmHoras Then linha("Horas") = Math.Round(CDbl(r("horas")), 2) Else linha("Tempos") = Db.I(r, "tempos")
                dt.Rows.Add(linha)
            Next
            Dim rpt As New Telerik.Reporting.Report() With {.Name = "EB204", .DocumentName = "Contagem de sumários por docente"}
            rpt.ReportParameters.Add("Periodo", Telerik.Reporting.ReportParameterType.String, dataInicio.ToString("dd-MM-yyyy") & " a " & dataTermo.ToString("dd-MM-yyyy"))
            rpt.DataSource = dt
            ' This report is always exported as an Excel workbook.
            Return RelatorioTelerik.Exporta(rpt, DownloadContentType.Excel)
        End Function

    End Class

End Namespace
