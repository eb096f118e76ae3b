Namespace InovarServices.EnsinoBasico

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Shared SELECT/FROM fragment that callers finish with their own WHERE. Callers must also
        ''' add ORDER BY d.pk_disciplina, because PostgreSQL requires DISTINCT ON (d.pk_disciplina)
        ''' to lead the sort; the result is one row per subject. Valor is the latest non-interim
        ''' grade of that enrolment and subject: highest periodo first, then highest key among ties.
        ''' It is '' when no such grade exists.
        ''' </summary>
        Private Const SqlDisciplinasAnoAluno As String =
            "SELECT DISTINCT ON (d.pk_disciplina) d.pk_disciplina AS ""Pk_Disciplina"", coalesce(d.nomeextenso, '') AS ""NomeExtenso"", " &
            "coalesce((SELECT ad.nota FROM avaliacaodisciplina ad WHERE ad.fk_matricula = m.pk_matricula AND ad.fk_disciplina = d.pk_disciplina AND NOT coalesce(ad.intercalar, false) " &
            "ORDER BY ad.periodo DESC, ad.pk_avaliacaodisciplina DESC LIMIT 1), '') AS ""Valor"", coalesce(mc.ordem, 0) AS ordem " &
            "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
            "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina "

        ''' <summary>
        ''' The subjects (Pk_Disciplina, NomeExtenso) of a pupil's latest enrolment in a school year
        ''' (grade) with his last grade in each (Valor), for the exam enrolment (EB104).
        ''' </summary>
        Public Function GetDadosParaMapa104(pkAluno As Integer, idAno As Integer) As DataTable
            ' The inner subquery selects a single enrolment: the pupil's enrolment whose grade
            ' equals idAno, where the enrolment's fk_anonaturma takes precedence over the class's
            ' fk_ano. Among those, it takes the latest anolectivo, then the highest key. If none
            ' matches, the equality is against NULL and the table comes back empty. The outer
            ' SELECT re-sorts by curriculum order and then name, and it drops the ordem column.
            Return Db.Q("SELECT ""Pk_Disciplina"", ""NomeExtenso"", ""Valor"" FROM (" & SqlDisciplinasAnoAluno &
                        "WHERE m.pk_matricula = (SELECT m2.pk_matricula FROM matricula m2 JOIN turma t2 ON t2.pk_turma = m2.fk_turma WHERE m2.fk_aluno = @a " &
                        "AND coalesce(m2.fk_anonaturma, t2.fk_ano) = @n ORDER BY t2.anolectivo DESC, m2.pk_matricula DESC LIMIT 1) ORDER BY d.pk_disciplina) x ORDER BY ordem, ""NomeExtenso""",
                        "a", pkAluno, "n", idAno)
        End Function

        ''' <summary>The same for the pupil's enrolment of the school year given when it is of the 6th grade (10).</summary>
        Public Function Mapa104DadosPara6Ano(pkAluno As Integer, anoLectivo As Integer) As DataTable
            ' The grade key is fixed at 10 here, and the enrolment is filtered by school year
            ' rather than picked by a subquery. If the pupil has several matching enrolments in
            ' that year, DISTINCT ON still leaves one row per subject.
            Return Db.Q("SELECT ""Pk_Disciplina"", ""NomeExtenso"", ""Valor"" FROM (" & SqlDisciplinasAnoAluno &
                        "WHERE m.fk_aluno = @a AND t.anolectivo = @l AND coalesce(m.fk_anonaturma, t.fk_ano) = 10 ORDER BY d.pk_disciplina) x ORDER BY ordem, ""NomeExtenso""",
                        "a", pkAluno, "l", anoLectivo)
        End Function

        ''' <summary>
        ''' The exam enrolment sheet (EB104): table Transita (one row: Ano, the year of the pupil's
        ''' enrolment of the school year, and Transita, whether it passed) and table Disciplina (the
        ''' subjects chosen: Pk_Disciplina, Disciplina, Classificacao).
        ''' </summary>
        Public Function ImprimeMapa104(pkAluno As Integer, anoLectivo As Integer, pksDisciplinas As List(Of Integer)) As DataSet
            ' Holds two tables: Transita and Disciplina.
            Dim ds As New DataSet
            ' Takes the pupil's latest enrolment in any school year up to anoLectivo, not only
            ' that exact year; ties go to the highest key. ILIKE anchors at the start and ignores
            ' case, so "Transitou" gives True but "Não transitou" gives False.
            Dim m = Db.Q("SELECT m.pk_matricula, coalesce(nullif(n.nomeextensoparaturma, ''), n.designacao, '') AS ano, " &
                         "(coalesce(m.transitaextenso, '') ILIKE 'transit%' OR coalesce(m.transitaextenso, '') ILIKE 'aprovad%' OR coalesce(m.transitaextenso, '') ILIKE 'conclu%') AS transita " &
                         "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = coalesce(m.fk_anonaturma, t.fk_ano) " &
                         "WHERE m.fk_aluno = @a AND t.anolectivo <= @l ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1", "a", pkAluno, "l", anoLectivo)
            ' Transita always ends up with exactly one row, so callers can read Rows(0) without
            ' checking.
            Dim transita As New DataTable("Transita")
            transita.Columns.Add("Ano", GetType(String))
            transita.Columns.Add("Transita", GetType(Boolean))
            ' Stays 0 when the pupil has no enrolment. The grade subquery below then searches for
            ' assessments of enrolment 0.
            Dim pkM = 0
            ' The first row is the chosen enrolment, because of DESC ordering with LIMIT 1.
            If m.Rows.Count > 0 Then
                transita.Rows.Add(Db.Str(m.Rows(0), "ano"), Db.B(m.Rows(0), "transita"))
                pkM = Db.I(m.Rows(0), "pk_matricula")
            Else
                ' Fallback row: empty year name and not passed.
                transita.Rows.Add("", False)
            End If
            ' Only subjects whose key is in pksDisciplinas are returned. Unknown keys are skipped,
            ' a repeated key still yields one row, and an empty list yields no rows. Classificacao
            ' uses the same latest-non-interim rule as the shared fragment, applied to enrolment
            ' pkM.
            Dim disc = Db.Q("SELECT d.pk_disciplina AS ""Pk_Disciplina"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                            "coalesce((SELECT ad.nota FROM avaliacaodisciplina ad WHERE ad.fk_matricula = @m AND ad.fk_disciplina = d.pk_disciplina AND NOT coalesce(ad.intercalar, false) " &
                            "ORDER BY ad.periodo DESC, ad.pk_avaliacaodisciplina DESC LIMIT 1), '') AS ""Classificacao"" FROM disciplina d WHERE d.pk_disciplina = ANY(@d) ORDER BY d.nomeextenso",
                            "m", pkM, "d", Db.Arr(pksDisciplinas))
            ' Renamed so that both tables in the DataSet can be found by the names Transita and
            ' Disciplina.
            disc.TableName = "Disciplina"
            ds.Tables.Add(transita)
            ds.Tables.Add(disc)
            Return ds
        End Function

        ''' <summary>The monitors of the host companies of the internships (EB128): Empresa, Monitor, Cargo, Telefone, Email.</summary>
        Public Function GetMapaEB128() As DataTable
            ' The inner join keeps only monitors linked to an existing company. Rows are sorted by
            ' company, then by monitor.
            Return Db.Q("SELECT coalesce(e.designacaosocial, '') AS ""Empresa"", coalesce(mo.nome, '') AS ""Monitor"", coalesce(mo.cargo, '') AS ""Cargo"", " &
                        "coalesce(mo.telefone, '') AS ""Telefone"", coalesce(mo.email, '') AS ""Email"" FROM monitorempresa mo JOIN empresa e ON e.pk_empresa = mo.fk_empresa " &
                        "ORDER BY e.designacaosocial, mo.nome")
        End Function

        ''' <summary>The pupils of a class on internship (EB129): Numero, Aluno, Empresa, Monitor, DataInicio, DataTermo.</summary>
        Public Function GetMapaEB129(pkTurma As Integer) As DataTable
            ' One row per internship record, so a pupil with two internships appears twice. The
            ' LEFT JOINs keep internships with no company or monitor, which show as ''. A missing
            ' date gives NULL from to_char, not ''.
            Return Db.Q("SELECT coalesce(m.numeroordemturma, 0) AS ""Numero"", coalesce(a.nome, '') AS ""Aluno"", coalesce(e.designacaosocial, '') AS ""Empresa"", " &
                        "coalesce(mo.nome, '') AS ""Monitor"", to_char(es.datainicio, 'DD-MM-YYYY') AS ""DataInicio"", to_char(es.datatermo, 'DD-MM-YYYY') AS ""DataTermo"" " &
                        "FROM estagioaluno es JOIN matricula m ON m.pk_matricula = es.fk_matricula JOIN identaluno a ON a.pk_identaluno = m.fk_aluno " &
                        "LEFT JOIN empresa e ON e.pk_empresa = es.fk_empresa LEFT JOIN monitorempresa mo ON mo.pk_monitorempresa = es.fk_monitorempresa " &
                        "WHERE m.fk_turma = @t ORDER BY m.numeroordemturma, a.nome, es.datainicio", "t", pkTurma)
        End Function

        ''' <summary>The record of a host company (EB130), field name to value.</summary>
        Public Function GetMapaEB130(pkEmpresa As Integer) As Dictionary(Of String, String)
            ' Returned empty when the company does not exist, so callers must check keys before
            ' reading them.
            Dim d As New Dictionary(Of String, String)
            ' The postal code is cp4, plus "-" and cp3 when cp3 is set: '1000' and '001' give
            ' '1000-001'. With no postal code row, both parts are NULL and the result is ''.
            ' Monitores joins every monitor name with ", " in alphabetical order.
            Dim dt = Db.Q("SELECT coalesce(e.designacaosocial, '') AS designacaosocial, coalesce(e.nif::varchar, '') AS nif, coalesce(e.morada, '') AS morada, " &
                          "trim(coalesce(cp.cp4, '') || CASE WHEN cp.cp3 IS NULL THEN '' ELSE '-' || cp.cp3 END) AS codigopostal, coalesce(cp.localidade, '') AS localidade, " &
                          "coalesce(e.telefone, '') AS telefone, coalesce(e.email, '') AS email, coalesce(e.representanteempresa, '') AS representante, " &
                          "coalesce(e.cargorepresentante, '') AS cargo, coalesce(e.areaactividade, '') AS areaactividade, " &
                          "coalesce((SELECT string_agg(mo.nome, ', ' ORDER BY mo.nome) FROM monitorempresa mo WHERE mo.fk_empresa = e.pk_empresa), '') AS monitores " &
                          "FROM empresa e LEFT JOIN codigopostal cp ON cp.pk_codigopostal = e.fk_codigopostal WHERE e.pk_empresa = @e", "e", pkEmpresa)
            ' Only the first row is read; the key filter allows at most one.
            If dt.Rows.Count = 0 Then Return d
            Dim r = dt.Rows(0)
            ' The dictionary keys differ from the SQL aliases, for example "cargo" becomes
            ' CargoRepresentante, so callers depend on the keys written here.
            d("DesignacaoSocial") = Db.Str(r, "designacaosocial")
            d("NIF") = Db.Str(r, "nif")
            d("Morada") = Db.Str(r, "morada")
            d("CodigoPostal") = Db.Str(r, "codigopostal")
            d("Localidade") = Db.Str(r, "localidade")
            d("Telefone") = Db.Str(r, "telefone")
            d("Email") = Db.Str(r, "email")
            d("Representante") = Db.Str(r, "representante")
            d("CargoRepresentante") = Db.Str(r, "cargo")
            d("AreaActividade") = Db.Str(r, "areaactividade")
            d("Monitores") = Db.Str(r, "monitores")
            Return d
        End Function

        ''' <summary>
        ''' The clauses (Numero, Clausula, Texto) of an internship agreement with a company (EB131);
        ''' apresentacao receives the agreement's title, preamble and dates.
        ''' </summary>
        Public Function GetMapaEB131(pkEmpresa As Integer, pkProtocolo As Integer, apresentacao As Dictionary(Of String, String)) As DataTable
            ' The agreement counts only if it belongs to pkEmpresa. A mismatched pair leaves
            ' apresentacao untouched, and the clause query below returns no rows.
            Dim p = Db.Q("SELECT coalesce(titulo, '') AS titulo, coalesce(apresentacao, '') AS apresentacao, datainicio, datatermo FROM protocoloestagio " &
                         "WHERE pk_protocoloestagio = @p AND fk_empresa = @e", "p", pkProtocolo, "e", pkEmpresa)
            ' apresentacao is an output argument filled in place. Passing Nothing skips it, and
            ' the clauses are still returned.
            If apresentacao IsNot Nothing AndAlso p.Rows.Count > 0 Then
                apresentacao("Titulo") = Db.Str(p.Rows(0), "titulo")
                apresentacao("Apresentacao") = Db.Str(p.Rows(0), "apresentacao")
                ' Dates are formatted day-month-year, or '' when NULL. DN is read a second time to
                ' get the value.
                apresentacao("DataInicio") = If(Db.DN(p.Rows(0), "datainicio").HasValue, Db.DN(p.Rows(0), "datainicio").Value.ToString("dd-MM-yyyy"), "")
                apresentacao("DataTermo") = If(Db.DN(p.Rows(0), "datatermo").HasValue, Db.DN(p.Rows(0), "datatermo").Value.ToString("dd-MM-yyyy"), "")
            End If
            ' The same company check is applied through the join. Clauses sharing an ordem keep
            ' the order of their keys.
            Return Db.Q("SELECT coalesce(c.ordem, 0) AS ""Numero"", coalesce(c.clausula, '') AS ""Clausula"", coalesce(c.texto, '') AS ""Texto"" FROM protocoloestagioclausula c " &
                        "JOIN protocoloestagio p ON p.pk_protocoloestagio = c.fk_protocoloestagio WHERE p.pk_protocoloestagio = @p AND p.fk_empresa = @e ORDER BY c.ordem, c.pk_protocoloestagioclausula",
                        "p", pkProtocolo, "e", pkEmpresa)
        End Function

        ''' <summary>
        ''' The final sheet of a 1st-cycle class (EB133): one row per pupil (Numero, Processo, Nome),
        ''' a column per subject with his final grade, and the result (Resultado); alphabetically or
        ''' by class number (numPautaTurmaProcesso: by process number).
        ''' </summary>
        Public Function GetMapaEB133(pkTurma As Integer, ordenarAlfabeticamente As Boolean, numPautaTurmaProcesso As Boolean) As DataTable
            ' Subject columns come from the class's curriculum offers, in curriculum order. The
            ' short name is used when it is not empty, otherwise the full name.
            Dim disciplinas = Db.Q("SELECT d.pk_disciplina, coalesce(nullif(d.nomereduzido, ''), d.nomeextenso, '') AS nome FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                   "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "t", pkTurma).Rows.Cast(Of DataRow)().ToList()
            ' Built only from fixed literals, so concatenating it into the SQL below adds no
            ' caller text. Alphabetical order takes precedence over process order, and the default
            ' is class number.
            Dim ordem = If(ordenarAlfabeticamente, "a.nome", If(numPautaTurmaProcesso, "a.numeroprocesso, a.nome", "m.numeroordemturma, a.nome"))
            Dim alunos = Db.Q("SELECT m.pk_matricula, coalesce(m.numeroordemturma, 0) AS numero, coalesce(a.numeroprocesso, 0) AS processo, coalesce(a.nome, '') AS nome, coalesce(m.transitaextenso, '') AS resultado " &
                              "FROM matricula m JOIN identaluno a ON a.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t ORDER BY " & ordem, "t", pkTurma)
            ' DISTINCT ON (enrolment, subject) with periodo DESC keeps one latest non-interim
            ' grade per pair, so the keys are unique and ToDictionary cannot meet a duplicate. A
            ' key looks like "15|7" for enrolment 15 and subject 7.
            Dim notas = Db.Q("SELECT DISTINCT ON (ad.fk_matricula, ad.fk_disciplina) ad.fk_matricula, ad.fk_disciplina, coalesce(ad.nota, '') AS nota FROM avaliacaodisciplina ad " &
                             "JOIN matricula m ON m.pk_matricula = ad.fk_matricula WHERE m.fk_turma = @t AND NOT coalesce(ad.intercalar, false) " &
                             "ORDER BY ad.fk_matricula, ad.fk_disciplina, ad.periodo DESC, ad.pk_avaliacaodisciplina DESC", "t", pkTurma) _
                .Rows.Cast(Of DataRow)().ToDictionary(Function(r) Db.I(r, "fk_matricula") & "|" & Db.I(r, "fk_disciplina"), Function(r) Db.Str(r, "nota"))
            ' Column layout: Numero, Processo, Nome, one text column per subject, then Resultado.
            Dim dt As New DataTable("EB133")
            dt.Columns.Add("Numero", GetType(Integer))
            dt.Columns.Add("Processo", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            Dim colunas As New Dictionary(Of Integer, String)
            For Each dsc In disciplinas
                Dim nome = Db.Str(dsc, "nome")
                ' A subject without any name gets a column named from its key, such as "Disciplina
                ' 42".
                If nome = "" Then nome = "Disciplina " & Db.I(dsc, "pk_disciplina")
                ' Column names must be unique within a DataTable. A second "Português" becomes
                ' "Português*", a third "Português**".
                While dt.Columns.Contains(nome)
                    nome &= "*"
                End While
                ' Maps the subject key to the column name actually used, so each grade lands in
                ' the right column even after renaming.
                colunas(Db.I(dsc, "pk_disciplina")) = nome
                dt.Columns.Add(nome, GetType(String))
            Next
            dt.Columns.Add("Resultado", GetType(String))
            For Each a As DataRow In alunos.Rows
                Dim linha = dt.NewRow()
                linha("Numero") = Db.I(a, "numero")
                linha("Processo") = Db.I(a, "processo")
                linha("Nome") = Db.Str(a, "nome")
                ' Runs once per subject column for every pupil, so each cell is filled.
                For Each c In colunas
                    Dim n As String = ""
                    ' TryGetValue leaves n as Nothing when the pupil has no grade in that subject;
                    ' the next line turns this into "".
                    notas.TryGetValue(Db.I(a, "pk_matricula") & "|" & c.Key, n)
                    linha(c.Value) = If(n, "")
                Next
                ' The raw outcome text, not the Boolean derived in ImprimeMapa104.
                linha("Resultado") = Db.Str(a, "resultado")
                dt.Rows.Add(linha)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The punctuality summaries between two dates (EB145), of the kinds given (none: all) and one teacher
        ''' (0: all): Data, Hora, Professor, Turma, Disciplina, Tipo, Sumario.
        ''' </summary>
        Public Function GetMapaEB145(dataInicio As Date, dataTermo As Date, pkTipoSumarioPontualidade As IEnumerable(Of Integer), pkDocente As Integer) As DataTable
            ' Both bounds are truncated to dates and compared with s.data::date, so every summary
            ' on the end day is included. An empty kinds array matches all kinds through
            ' cardinality = 0, and a teacher of 0 matches everyone. The teacher is the summary's
            ' own, falling back to the timetable's. The inner join drops summaries that have no
            ' punctuality kind.
            Return Db.Q("SELECT to_char(s.data, 'DD-MM-YYYY') AS ""Data"", coalesce(h.horainicio, '') || ' - ' || coalesce(h.horatermo, '') AS ""Hora"", coalesce(p.nome, '') AS ""Professor"", " &
                        "trim(coalesce(nullif(n.nomeabreviadoparaturma, ''), n.designacao, '') || ' ' || coalesce(t.designacao, '')) AS ""Turma"", coalesce(d.nomeextenso, '') AS ""Disciplina"", " &
                        "coalesce(tp.designacao, '') AS ""Tipo"", coalesce(s.texto, '') AS ""Sumario"" " &
                        "FROM sumario s JOIN horario h ON h.pk_horario = s.fk_horario JOIN tiposumariopontualidade tp ON tp.pk_tiposumariopontualidade = s.fk_tiposumariopontualidade " &
                        "LEFT JOIN professor p ON p.pk_professor = coalesce(s.fk_professor, h.fk_professor) LEFT JOIN turma t ON t.pk_turma = h.fk_turma " &
                        "LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina " &
                        "WHERE s.data::date BETWEEN @i AND @f AND (cardinality(@k) = 0 OR s.fk_tiposumariopontualidade = ANY(@k)) AND (@p = 0 OR coalesce(s.fk_professor, h.fk_professor) = @p) " &
                        "ORDER BY s.data, h.horainicio, p.nome", "i", dataInicio.Date, "f", dataTermo.Date, "k", Db.Arr(pkTipoSumarioPontualidade), "p", pkDocente)
        End Function

    End Class

End Namespace
