Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Work placements (FCT) and final projects (PAP): attendance, summaries and grades.</summary>
    Partial Public Class FCTService

        ''' <summary>
        ''' One row per attendance day (assiduidadefct), joined to its placement, the placement's
        ''' enrolment and the student. The company is left-joined, so a placement without one gives
        ''' empresa "". The text ends without a WHERE, so callers either append a WHERE or wrap it
        ''' as a subquery. fk_alunofctestagio is kept so the attendance map can join the placement
        ''' again for its planned hours.
        ''' </summary>
        Private Const SqlPresencasFCT As String =
            "SELECT a.pk_assiduidadefct, a.fk_alunofctestagio, a.data, coalesce(a.horaentrada, '') AS horaentrada, coalesce(a.horasaida, '') AS horasaida, coalesce(a.horas, 0) AS horas, " &
            "coalesce(a.faltou, false) AS faltou, coalesce(a.observacoes, '') AS observacoes, s.fk_matriculaalunofct, f.fk_aluno, f.fk_turma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, " &
            "coalesce(e.nome, '') AS empresa, s.fk_professororientador " &
            "FROM assiduidadefct a JOIN alunofctestagio s ON s.pk_alunofctestagio = a.fk_alunofctestagio JOIN matriculaalunofct f ON f.pk_matriculaalunofct = s.fk_matriculaalunofct " &
            "LEFT JOIN identaluno i ON i.pk_identaluno = f.fk_aluno LEFT JOIN empresa e ON e.pk_empresa = s.fk_empresa "

        ''' <summary>
        ''' The placement attendance of the students of the classes between two dates, one row per
        ''' student (and company, when asked): Processo, Nome, Turma, Empresa, Dias, Faltas, Horas,
        ''' HorasPrevistas, Percentagem, MinimoCumprido (95% of the hours planned, when asked to check it).
        ''' </summary>
        Public Function DaMapaAssiduidadeFCT(dataInicio As Date, dataFim As Date, turmas As List(Of Integer), idProfessor As Integer, comEmpresa As Boolean, validarMinimoHoras As Boolean) As DataTable
            ' The typed columns keep Horas, Percentagem and MinimoCumprido numeric and boolean for
            ' the report rather than text.
            Dim dt = NovaTabela("MapaAssiduidadeFCT", "Processo:Int32", "Nome", "Turma", "Empresa", "Dias:Int32", "Faltas:Int32", "Horas:Double", "HorasPrevistas:Double", "Percentagem:Double", "MinimoCumprido:Boolean")
            ' Groups by class, process number and name, and by company only when comEmpresa.
            ' Otherwise empresa is the constant '', which does not split the groups. Absent days
            ' count as faltas and add 0 hours. The planned hours are the maximum over the group's
            ' placements, not their sum. Both date ends are inclusive, and a teacher of 0 means
            ' every tutor. An empty class list returns no rows.
            Dim src = PQ("SELECT x.fk_turma, x.processo, x.nome, " & If(comEmpresa, "x.empresa", "''") & " AS empresa, count(*) FILTER (WHERE NOT x.faltou) AS dias, count(*) FILTER (WHERE x.faltou) AS faltas, " &
                         "sum(CASE WHEN x.faltou THEN 0 ELSE x.horas END) AS horas, max(coalesce(s.horas, 0)) AS previstas FROM (" & SqlPresencasFCT & ") x JOIN alunofctestagio s ON s.pk_alunofctestagio = x.fk_alunofctestagio " &
                         "WHERE x.fk_turma = ANY(@t) AND x.data::date BETWEEN @i AND @f AND (@p = 0 OR x.fk_professororientador = @p) " &
                         "GROUP BY x.fk_turma, x.processo, x.nome" & If(comEmpresa, ", x.empresa", "") & " ORDER BY x.fk_turma, x.nome",
                         "t", PArr(turmas), "i", dataInicio.Date, "f", dataFim.Date, "p", idProfessor)
            ' One instance serves every row. Each row's class name comes from DaNomeDaTurma with
            ' the curricular-year flag off.
            Dim ts As New TurmaService
            For Each r As DataRow In src.Rows
                Dim horas = RD(r, "horas"), previstas = RD(r, "previstas")
                ' The percentage is rounded to 2 decimals: 380 hours of 400 planned give 95. When
                ' nothing is planned it is 0, which avoids a division by zero.
                Dim perc = If(previstas > 0, Math.Round(horas * 100 / previstas, 2), 0)
                ' The minimum holds when no check was asked for, when nothing is planned, or when
                ' the rounded percentage is at least 95. For example, 379.9 of 400 gives 94.97 and
                ' fails. Because the rounding happens before the comparison, 94.996 becomes 95 and
                ' passes.
                dt.Rows.Add(RI(r, "processo"), RS(r, "nome"), ts.DaNomeDaTurma(RI(r, "fk_turma"), False), RS(r, "empresa"), RI(r, "dias"), RI(r, "faltas"), horas, previstas, perc,
                            Not validarMinimoHoras OrElse previstas = 0 OrElse perc >= 95)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Same map with teacher 0, so placements of every tutor count.
        ''' </summary>
        Public Function DaMapaAssiduidadeFCT(dataInicio As Date, dataFim As Date, turmas As List(Of Integer), comEmpresa As Boolean, validarMinimoHoras As Boolean) As DataTable
            Return DaMapaAssiduidadeFCT(dataInicio, dataFim, turmas, 0, comEmpresa, validarMinimoHoras)
        End Function

        ''' <summary>
        ''' The attendance sheet of one placement (between two dates when asked): Data, DiaSemana,
        ''' HoraEntrada, HoraSaida, Horas, Faltou (1 for an absence), Observacoes; newest day first.
        ''' </summary>
        Public Function DaFolhaAssiduidadeFCT(idAlunoFCTEstagio As Integer, entreDatas As Boolean, dataInicio As Date, dataFim As Date) As DataTable
            ' Faltou is stored as 1 or 0 rather than a boolean, so a report can sum it.
            Dim dt = NovaTabela("FolhaAssiduidadeFCT", "Data", "DiaSemana", "HoraEntrada", "HoraSaida", "Horas:Double", "Faltou:Int32", "Observacoes")
            ' When entreDatas is False, "NOT @b" is true and every day of the placement is
            ' returned. The dates are still sent but have no effect. Rows come newest first.
            For Each r As DataRow In PQ(SqlPresencasFCT & "WHERE a.fk_alunofctestagio = @e AND (NOT @b OR a.data::date BETWEEN @i AND @f) ORDER BY a.data DESC",
                                       "e", idAlunoFCTEstagio, "b", entreDatas, "i", dataInicio.Date, "f", dataFim.Date).Rows
                ' A null date gives "" for both the date and the weekday columns.
                Dim d = RDN(r, "data")
                ' The weekday is always the full Portuguese name ("dddd" in pt-PT), whatever
                ' culture the server runs in.
                dt.Rows.Add(If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), If(d.HasValue, d.Value.ToString("dddd", New Globalization.CultureInfo("pt-PT")), ""),
                            RS(r, "horaentrada"), RS(r, "horasaida"), RD(r, "horas"), If(RB(r, "faltou"), 1, 0), RS(r, "observacoes"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The lesson summaries of the placement tutors (table sumariofct): of one student's placement
        ''' when porAluno, else of the whole class (of one teacher when given): Data, Processo, Nome, Docente, Horas, Sumario.
        ''' </summary>
        Public Function DaSumariosFCT(idMatriculaAlunoFCT As Integer, idTurma As Integer, idProfessor As Integer, porAluno As Boolean) As DataTable
            ' Table and column names are passed as text because SQL identifiers cannot be
            ' parameters. Sumarios concatenates them into the query.
            Return Sumarios("sumariofct", "fk_matriculaalunofct", "matriculaalunofct", "pk_matriculaalunofct", idMatriculaAlunoFCT, idTurma, idProfessor, porAluno)
        End Function

        ''' <summary>The lesson summaries of the final projects' supervisors (table sumariopap), as DaSumariosFCT.</summary>
        Public Function DaSumariosPAP(idMatriculaAlunoPAP As Integer, idTurma As Integer, idProfessor As Integer, porAluno As Boolean) As DataTable
            ' Same query as the FCT summaries, run on the final-project tables.
            Return Sumarios("sumariopap", "fk_matriculaalunopap", "matriculaalunopap", "pk_matriculaalunopap", idMatriculaAlunoPAP, idTurma, idProfessor, porAluno)
        End Function

        Private Function Sumarios(tabela As String, colMatricula As String, tabelaMatricula As String, pkMatricula As String, idMatricula As Integer, idTurma As Integer, idProfessor As Integer, porAluno As Boolean) As DataTable
            Dim dt = NovaTabela("Sumarios", "Data", "Processo:Int32", "Nome", "Docente", "Horas:Double", "Sumario")
            For Each r As DataRow In PQ("SELECT s.data, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, coalesce(p.nome, '') AS docente, coalesce(s.horas, 0) AS horas, coalesce(s.sumario, '') AS sumario " &
                                       "FROM " & tabela & " s JOIN " & tabelaMatricula & " m ON m." & pkMatricula & " = s." & colMatricula & " LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                       "LEFT JOIN professor p ON p.pk_professor = s.fk_professor WHERE m.fk_turma = @t AND (@p = 0 OR s.fk_professor = @p) AND (NOT @a OR s." & colMatricula & " = @m) ORDER BY s.data, i.nome",
                                       "t", idTurma, "p", idProfessor, "a", porAluno, "m", idMatricula).Rows
                Dim d = RDN(r, "data")
                ' A null date becomes "". The remaining values are already coalesced, so the
                ' readers only add a guard for missing columns.
                dt.Rows.Add(If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), RI(r, "processo"), RS(r, "nome"), RS(r, "docente"), RD(r, "horas"), RS(r, "sumario"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The placement (FCT) grades of the students of a class over the three curricular years of its course:
        ''' AnoLectivo1..3, Turma1..3 (the same in every row), Processo, NumOrdem, Nome, Nota1..3, Horas1..3, NotaFinal (weighted by the hours).
        ''' </summary>
        Public Function DaPautaAvaliacaoFCT(idTurma As Integer, idEscola As Integer, anoCurricular123 As Boolean) As DataTable
            ' One row per student. The year and class columns repeat the same values in every row
            ' so a report header can read them from any row.
            Dim dt = NovaTabela("PautaFCT", "AnoLectivo1", "AnoLectivo2", "AnoLectivo3", "Turma1", "Turma2", "Turma3", "Processo:Int32", "NumOrdem:Int32", "Nome",
                                "Nota1", "Nota2", "Nota3", "Horas1:Double", "Horas2:Double", "Horas3:Double", "NotaFinal")
            Dim ts As New TurmaService
            ' The code reads three entries, one per curricular year, and treats 0 as a year with
            ' no class. Such a year gets an empty school year and name.
            Dim turmas = ts.DaLista3TurmasCurso(idTurma, idEscola)
            ' A class with no anolectivo makes PInt return 0, which AnoLectivoTexto turns into "".
            Dim anos = turmas.Select(Function(t) If(t = 0, "", AnoLectivoTexto(PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", t)))).ToList()
            Dim nomes = turmas.Select(Function(t) If(t = 0, "", ts.DaNomeDaTurma(t, anoCurricular123))).ToList()
            ' Summing every item gives the course's total FCT hours for each curricular year.
            ' These hours weight that year's grade.
            Dim horas = New CursoService().DaCargaHorariaDisciplinaFCT(turmas(0), turmas(1), turmas(2), False)
            Dim h1 = horas.Sum(Function(x) x.Horas1Ano), h2 = horas.Sum(Function(x) x.Horas2Ano), h3 = horas.Sum(Function(x) x.Horas3Ano)
            For Each a In New TurmaWebService().DaListaAlunosParaAvaliacaoFCT(idTurma, 1, Nothing, False)
                ' Only years with a grade above 0 add to the sum, so a grade of 0 counts as no
                ' grade. Example: 14 with 140 hours and 16 with 280 hours give 1960 + 4480 = 6440.
                Dim soma = a.Nota_1Ano * If(a.Nota_1Ano > 0, h1, 0) + a.Nota_2Ano * If(a.Nota_2Ano > 0, h2, 0) + a.Nota_3Ano * If(a.Nota_3Ano > 0, h3, 0)
                ' The divisor uses the same test as the sum. With the example above it is 140 +
                ' 280 = 420, and the missing third year adds nothing.
                Dim div = If(a.Nota_1Ano > 0, h1, 0) + If(a.Nota_2Ano > 0, h2, 0) + If(a.Nota_3Ano > 0, h3, 0)
                ' 6440 / 420 = 15.33 rounds to 15, and a mean of 15.5 would round up to 16. With
                ' no graded year the divisor is 0 and the final grade is "".
                Dim final = If(div > 0, CStr(Math.Round(soma / div, MidpointRounding.AwayFromZero)), "")
                ' A missing year's grade is printed as "". Its hours h1..h3 are still printed,
                ' because they are the course's hours, not the student's.
                dt.Rows.Add(anos(0), anos(1), anos(2), nomes(0), nomes(1), nomes(2), a.Processo, a.NumOrdem, a.Nome,
                            If(a.Nota_1Ano > 0, CStr(a.Nota_1Ano), ""), If(a.Nota_2Ano > 0, CStr(a.Nota_2Ano), ""), If(a.Nota_3Ano > 0, CStr(a.Nota_3Ano), ""), h1, h2, h3, final)
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The start year, a slash, and the following year. 0 means no school year and gives "".
        ''' </summary>
        Friend Shared Function AnoLectivoTexto(ano As Integer) As String
            If ano = 0 Then Return ""
            Return ano & "/" & (ano + 1)
        End Function

        ''' <summary>
        ''' The grades of the placement's training units (UFCD modules of the FCT subject) of the students of a class:
        ''' Processo, NumOrdem, Nome, Modulo, CodigoModulo, Horas, Nota, Turma.
        ''' </summary>
        Public Function DaPautaAvaliacaoFCT_UFCDs(idTurma As Integer, idEscola As Integer, anoCurricular123 As Boolean, ordemNatural As Boolean) As DataTable
            Dim dt = NovaTabela("PautaFCTUFCD", "Processo:Int32", "NumOrdem:Int32", "Nome", "Modulo", "CodigoModulo", "Horas:Double", "Nota", "Turma")
            ' Computed once and repeated on every row.
            Dim nomeTurma = New TurmaService().DaNomeDaTurma(idTurma, anoCurricular123)
            ' Keeps only UFCD modules of the placement subject. The subject matches by the acronym
            ' FCT in any case, or by its full name. Each "_" in the LIKE matches any single
            ' character, so the name matches with or without the accented letters. Modules are
            ' ordered by number and code when ordemNatural, otherwise by designation.
            For Each r As DataRow In PQ("SELECT coalesce(i.numeroprocesso, 0) AS processo, coalesce(m.numeroordemturma, 0) AS numordem, coalesce(i.nome, '') AS nome, coalesce(mo.designacao, '') AS modulo, " &
                                       "coalesce(mo.codigo, '') AS codigo, coalesce(mo.cargahoraria, 0) AS horas, coalesce(lmm.nota, '') AS nota FROM matricula m JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula " &
                                       "JOIN linhamatriculamodulo lmm ON lmm.fk_linhamatricula = lm.pk_linhamatricula JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo " &
                                       "JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular " &
                                       "JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                                       "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                       "WHERE m.fk_turma = @t AND coalesce(mo.ufcd, false) AND (upper(coalesce(d.sigla, '')) = 'FCT' OR upper(coalesce(d.nomeextenso, '')) LIKE '%FORMA__O EM CONTEXTO DE TRABALHO%') " &
                                       "ORDER BY m.numeroordemturma, i.nome, " & If(ordemNatural, "mo.numero, mo.codigo", "mo.designacao"), "t", idTurma).Rows
                ' Modules without a grade keep Nota "", because the query coalesces null grades.
                dt.Rows.Add(RI(r, "processo"), RI(r, "numordem"), RS(r, "nome"), RS(r, "modulo"), RS(r, "codigo"), RD(r, "horas"), RS(r, "nota"), nomeTurma)
            Next
            Return dt
        End Function

    End Class

    Partial Public Class EmpresaService

        ''' <summary>
        ''' Ends without a WHERE so each caller appends its own filter. The column "nome" is what
        ''' Empresas copies into DesignacaoSocial.
        ''' </summary>
        Private Const SqlEmpresa As String =
            "SELECT pk_empresa, coalesce(nome, '') AS nome, coalesce(nif, '') AS nif, coalesce(morada, '') AS morada, coalesce(cp4, '') AS cp4, coalesce(cp3, '') AS cp3, " &
            "coalesce(localidade, '') AS localidade, coalesce(telefone, '') AS telefone, coalesce(email, '') AS email, coalesce(cae, '') AS cae, coalesce(actividadeprincipal, '') AS actividadeprincipal, " &
            "coalesce(naturezajuridica, '') AS naturezajuridica, coalesce(representante, '') AS representante, coalesce(cargorepresentante, '') AS cargorepresentante, coalesce(observacoes, '') AS observacoes FROM empresa "

        ''' <summary>
        ''' Turns every row into a DTO. The SQL already coalesces nulls, and RS adds "" for any
        ''' missing column.
        ''' </summary>
        Private Shared Function Empresas(dt As DataTable) As List(Of DTOListaEmpresas)
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) New DTOListaEmpresas With {
                .PK_Empresa = RI(r, "pk_empresa"), .DesignacaoSocial = RS(r, "nome"), .NIF = RS(r, "nif"), .Morada = RS(r, "morada"), .CP4 = RS(r, "cp4"), .CP3 = RS(r, "cp3"),
                .Localidade = RS(r, "localidade"), .Telefone = RS(r, "telefone"), .Email = RS(r, "email"), .CAE = RS(r, "cae"), .ActividadePrincipal = RS(r, "actividadeprincipal"),
                .NaturezaJuridica = RS(r, "naturezajuridica"), .RepresentanteEmpresa = RS(r, "representante"), .CargoRepresentante = RS(r, "cargorepresentante"), .Observacoes = RS(r, "observacoes")}).ToList()
        End Function

        ''' <summary>The school's companies, by name.</summary>
        Public Function DaListaEmpresas(idEscola As Integer) As List(Of DTOListaEmpresas)
            ' Includes companies with no school (fk_escola null) as well as the school's own,
            ' sorted together by name.
            Return Empresas(PQ(SqlEmpresa & "WHERE fk_escola = @e OR fk_escola IS NULL ORDER BY nome", "e", idEscola))
        End Function

        ''' <summary>The company given (a list of one, empty when there is none).</summary>
        Public Function DaEmpresa(idEmpresa As Integer) As List(Of DTOListaEmpresas)
            ' Returns a list rather than one object, so a missing company gives an empty list, not
            ' Nothing.
            Return Empresas(PQ(SqlEmpresa & "WHERE pk_empresa = @e", "e", idEmpresa))
        End Function

        ''' <summary>The clauses of the company's protocols (table protocoloempresaclausula), in order.</summary>
        Public Function DaListaProtocolosEmpresa(idEmpresa As Integer) As List(Of DTOProtocoloEmpresa)
            ' The filter text must use the same parameter names as the pairs passed after it ("e",
            ' and "p" below).
            Return Clausulas("WHERE p.fk_empresa = @e", "e", idEmpresa)
        End Function

        ''' <summary>The clauses of one protocol of the company.</summary>
        Public Function DaListaProtocolosEmpresaPeloIDProtocolo(idEmpresa As Integer, idProtocolo As Integer) As List(Of DTOProtocoloEmpresa)
            ' Adds the protocol key to the company filter, so an id of another company's protocol
            ' returns nothing.
            Return Clausulas("WHERE p.fk_empresa = @e AND p.pk_protocoloempresa = @p", "e", idEmpresa, "p", idProtocolo)
        End Function

        ''' <summary>
        ''' nv is handed on as PQ's ParamArray unchanged. The inner join leaves out protocols that
        ''' have no clauses.
        ''' </summary>
        Private Function Clausulas(filtro As String, ParamArray nv() As Object) As List(Of DTOProtocoloEmpresa)
            ' Clauses are ordered by protocol, then by ordem, with the clause key breaking ties
            ' between equal ordem values.
            Return PQ("SELECT p.pk_protocoloempresa, coalesce(p.contrato, '') AS contrato, coalesce(c.clausula, '') AS clausula, coalesce(c.titulo, '') AS titulo FROM protocoloempresa p " &
                      "JOIN protocoloempresaclausula c ON c.fk_protocoloempresa = p.pk_protocoloempresa " & filtro & " ORDER BY p.pk_protocoloempresa, c.ordem, c.pk_protocoloempresaclausula", nv) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOProtocoloEmpresa With {.PK_Protocolo = RI(r, "pk_protocoloempresa"), .Contrato = RS(r, "contrato"),
                    .Clausula = RS(r, "clausula"), .TituloClausula = RS(r, "titulo")}).ToList()
        End Function

        ''' <summary>True when any of the placements given has an absence in its attendance.</summary>
        Public Function CheckTemFaltasAssiduidadeAlunoFCT(idsAlunoFCTEstagio As List(Of Integer)) As Boolean
            ' An empty or Nothing list becomes an empty array, which matches no row. The count is
            ' then 0 and the answer is False.
            Return PInt("SELECT count(*) FROM assiduidadefct WHERE fk_alunofctestagio = ANY(@e) AND coalesce(faltou, false)", "e", PArr(idsAlunoFCTEstagio)) > 0
        End Function

    End Class

    Partial Public Class EscolaService

        ''' <summary>The clauses of the school's work placement (FCT) regulation (table regulamentoescola, tipo FCT), in order.</summary>
        Public Function DaListaRegulamentosFCT(idEscola As Integer) As List(Of DTORegulamentoFCT)
            ' "FCT" selects the placement regulation rows of regulamentoescola.tipo.
            Return Regulamentos(idEscola, "FCT")
        End Function

        ''' <summary>The clauses of the school's final project (PAP) regulation.</summary>
        Public Function DaListaRegulamentosPAP(idEscola As Integer) As List(Of DTORegulamentoFCT)
            ' Same rows and mapping as the FCT regulation, with tipo "PAP".
            Return Regulamentos(idEscola, "PAP")
        End Function

        Private Function Regulamentos(idEscola As Integer, tipo As String) As List(Of DTORegulamentoFCT)
            ' Returns the school's own clauses and the shared ones (null school) in a single
            ' ordering by ordem, then key. The two sets interleave rather than follow one another.
            Return PQ("SELECT pk_regulamentoescola, coalesce(clausula, '') AS clausula, coalesce(descricao, '') AS descricao, coalesce(titulo, '') AS titulo FROM regulamentoescola " &
                      "WHERE (fk_escola = @e OR fk_escola IS NULL) AND tipo = @t ORDER BY ordem, pk_regulamentoescola", "e", idEscola, "t", tipo).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New DTORegulamentoFCT With {.PK_Regulamento = RI(r, "pk_regulamentoescola"), .Clausula_Contrato = RS(r, "clausula"),
                    .Descricao_Clausula = RS(r, "descricao"), .Titulo_Clausula = RS(r, "titulo")}).ToList()
        End Function

        ''' <summary>The school's settings of the reports of a print bar (shown or not, certified name).</summary>
        Public Function DaListaRelatoriosConfigurados(idEscola As Integer, nomeBarraImpressao As String) As List(Of DTORelatorio)
            ' A Nothing bar name is sent as "", so it only matches rows stored with "". A null in
            ' the table is not equal to "".
            Return PQ("SELECT pk_configuracaorelatorio, nomerelatorio, nomebarraimpressao, mostrar, coalesce(certificacao, '') AS certificacao FROM configuracaorelatorio " &
                      "WHERE fk_escola = @e AND nomebarraimpressao = @b ORDER BY nomerelatorio", "e", idEscola, "b", If(nomeBarraImpressao, "")).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New DTORelatorio(RI(r, "pk_configuracaorelatorio"), RS(r, "nomerelatorio"), RS(r, "nomebarraimpressao"), RB(r, "mostrar"), RS(r, "certificacao"))).ToList()
        End Function

        ''' <summary>Saves the school's settings of the reports given (new or changed), with the user's address in the change log.</summary>
        Public Sub GravaListaRelatoriosConfigurados(idEscola As Integer, lista As List(Of DTORelatorio), ipUtilizador As String)
            ' A Nothing list saves nothing.
            For Each r In If(lista, New List(Of DTORelatorio))
                ' PostgreSQL's ON CONFLICT needs a unique constraint on (fk_escola, nomerelatorio,
                ' nomebarraimpressao). An existing row keeps its key, and only mostrar,
                ' certificacao, the address and the time change. _PKConfiguracaoRelatorio is not
                ' read.
                PX("INSERT INTO configuracaorelatorio (fk_escola, nomerelatorio, nomebarraimpressao, mostrar, certificacao, ipalteracao, dataalteracao) VALUES (@e, @n, @b, @m, @c, @ip, now()) " &
                   "ON CONFLICT (fk_escola, nomerelatorio, nomebarraimpressao) DO UPDATE SET mostrar = EXCLUDED.mostrar, certificacao = EXCLUDED.certificacao, ipalteracao = EXCLUDED.ipalteracao, dataalteracao = now()",
                   "e", idEscola, "n", r._NomeRelatorio, "b", r._NomeBarraImpressao, "m", r._MostrarRelatorio, "c", r._Certificacao, "ip", If(ipUtilizador, ""))
            Next
        End Sub

    End Class

End Namespace

Namespace InovarProfissionalDAL.DALDTOs

    ''' <summary>A clause of a company's work placement protocol.</summary>
    Partial Public Class DTOProtocoloEmpresa
        ''' <summary>
        ''' Filled by EmpresaService.Clausulas. Several instances share one PK_Protocolo, one per
        ''' clause.
        ''' </summary>
        Public Property PK_Protocolo As Integer
        Public Property Contrato As String = ""
        Public Property Clausula As String = ""
        Public Property TituloClausula As String = ""
    End Class

    ''' <summary>A clause of the school's work placement (FCT) or final project (PAP) regulation.</summary>
    Partial Public Class DTORegulamentoFCT
        ''' <summary>
        ''' Filled by EscolaService.Regulamentos for both FCT and PAP clauses.
        ''' </summary>
        Public Property PK_Regulamento As Integer
        Public Property Clausula_Contrato As String = ""
        Public Property Descricao_Clausula As String = ""
        Public Property Titulo_Clausula As String = ""
    End Class

    ''' <summary>The school's setting of one report of a print bar.</summary>
    Partial Public Class DTORelatorio
        Public Property _PKConfiguracaoRelatorio As Integer
        Public Property _NomeRelatorio As String = ""
        Public Property _NomeBarraImpressao As String = ""
        ''' <summary>
        ''' A setting built with the parameterless constructor shows its report by default.
        ''' </summary>
        Public Property _MostrarRelatorio As Boolean = True
        Public Property _Certificacao As String = ""

        ''' <summary>
        ''' Declaring the five-value constructor removes the implicit parameterless one. This
        ''' declaration keeps "New DTORelatorio()" and object initializers working.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Used by DaListaRelatoriosConfigurados to copy each row's values in order.
        ''' </summary>
        Public Sub New(pk As Integer, nomeRelatorio As String, nomeBarraImpressao As String, mostrar As Boolean, certificacao As String)
            _PKConfiguracaoRelatorio = pk
            _NomeRelatorio = nomeRelatorio
            _NomeBarraImpressao = nomeBarraImpressao
            _MostrarRelatorio = mostrar
            _Certificacao = certificacao
        End Sub
    End Class

    ''' <summary>Tutors of a placement: the school's supervising teacher and the company's monitor.</summary>
    Partial Public Class DTOAlunosFCTEstagio

        ''' <summary>The supervising teacher of the placement (alunofctestagio.fk_professororientador).</summary>
        Public ReadOnly Property _NomeOrientador As String
            Get
                ' Every read runs a query, using _PKMatriculaAlunoFCTEstagio as the
                ' alunofctestagio key. No placement, no teacher set, or a null name all give "",
                ' through the inner join and PStr.
                Return PStr("SELECT p.nome FROM alunofctestagio s JOIN professor p ON p.pk_professor = s.fk_professororientador WHERE s.pk_alunofctestagio = @s", "s", _PKMatriculaAlunoFCTEstagio)
            End Get
        End Property

        ''' <summary>The company's monitor of the placement.</summary>
        Public ReadOnly Property _NomeMonitor As String
            Get
                ' Also queries on each read. A null or missing monitor gives "".
                Return PStr("SELECT monitor FROM alunofctestagio WHERE pk_alunofctestagio = @s", "s", _PKMatriculaAlunoFCTEstagio)
            End Get
        End Property

    End Class

End Namespace
