Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Friend Module CertificadoProfissional

        ''' <summary>
        ''' The subjects (and, with comModulos, the modules) of a student over the course offer of
        ''' a class, as printed on certificates and qualification records: Componente, Disciplina,
        ''' Modulo, CargaHoraria, Classificacao (the module's grade, or the subject's final grade:
        ''' the mean of its module grades, rounded), Data (of the last grade), Ano (curricular
        ''' year), FaltamModulos (on a subject's row: its modules not yet passed), then the final
        ''' project (PAP) and work placement (FCT) rows when their grades are above 0. Modules
        ''' without a grade only with comSemNotas.
        ''' </summary>
        Public Function TabelaCertificado(idTurma As Integer, idAluno As Integer, comModulos As Boolean, pap As Double, fct As Double, comSemNotas As Boolean,
                                          ordemNatural As Boolean, Optional turmas As List(Of Integer) = Nothing) As DataTable
            Dim dt = NovaTabela("Certificado", "Componente", "Disciplina", "Modulo", "CargaHoraria:Double", "Classificacao", "Data", "Ano", "FaltamModulos:Int32")
            Dim lt = If(turmas IsNot Nothing AndAlso turmas.Count > 0, turmas.Where(Function(t) t > 0).ToList(), TurmasCurso(idTurma))
            Dim rows = PQ("SELECT x.pk_disciplina, x.nomeextenso, x.componente, x.fk_componenteformacao, x.ordem AS ordemdisc, mo.pk_modulocurricular, mo.codigo, mo.numero, mo.designacao, " &
                          "coalesce(mo.cargahoraria, 0) AS horas, coalesce(an.ordem, 0) AS ano, " &
                          "(SELECT lmm.nota FROM linhamatriculamodulo lmm JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                          " WHERE lmm.fk_distribuicaomodulo = dm.pk_distribuicaomodulo AND m.fk_aluno = @a AND coalesce(lmm.nota, '') <> '' ORDER BY lmm.datanota DESC NULLS LAST LIMIT 1) AS nota, " &
                          "(SELECT lmm.datanota FROM linhamatriculamodulo lmm JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula JOIN matricula m ON m.pk_matricula = lm.fk_matricula " &
                          " WHERE lmm.fk_distribuicaomodulo = dm.pk_distribuicaomodulo AND m.fk_aluno = @a AND coalesce(lmm.nota, '') <> '' ORDER BY lmm.datanota DESC NULLS LAST LIMIT 1) AS datanota " &
                          "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular " &
                          "JOIN turma t ON t.pk_turma = x.fk_turma LEFT JOIN anocurricular an ON an.pk_anocurricular = t.fk_ano WHERE x.fk_turma = ANY(@t) " &
                          "ORDER BY x.fk_componenteformacao, x.ordem, x.nomeextenso, " & If(ordemNatural, "mo.numero, mo.codigo", "mo.codigo, mo.numero"), "a", idAluno, "t", lt.ToArray())
            For Each g In rows.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina"))
                Dim f = g.First()
                Dim notas = g.Select(Function(r) TurmaService.NotaNumero(RS(r, "nota"))).Where(Function(n) n > 0).ToList()
                Dim ultima = g.Select(Function(r) RDN(r, "datanota")).Where(Function(d) d.HasValue).Select(Function(d) d.Value).DefaultIfEmpty().Max()
                Dim completa = g.All(Function(r) TurmaService.NotaNumero(RS(r, "nota")) >= 9.5)
                Dim final = If(completa AndAlso notas.Count > 0, CStr(CInt(Math.Round(notas.Average(), MidpointRounding.AwayFromZero))), "")
                dt.Rows.Add(RS(f, "componente"), RS(f, "nomeextenso"), "", g.Sum(Function(r) RD(r, "horas")), final, If(final = "" OrElse ultima = Nothing, "", ultima.ToString("dd-MM-yyyy")),
                            If(RI(f, "ano") > 0, RI(f, "ano") & ".º Ano", ""), g.Count(Function(r) TurmaService.NotaNumero(RS(r, "nota")) < 9.5))
                If comModulos Then
                    For Each r In g
                        If Not comSemNotas AndAlso RS(r, "nota") = "" Then Continue For
                        dt.Rows.Add(RS(r, "componente"), RS(r, "nomeextenso"), NomeModulo(r), RD(r, "horas"), RS(r, "nota"), Data(RDN(r, "datanota")), If(RI(r, "ano") > 0, RI(r, "ano") & ".º Ano", ""))
                    Next
                End If
            Next
            If pap > 0 Then dt.Rows.Add("", "Prova de Aptidão Profissional (PAP)", "", 0, FormatNumber(pap, 0), "", "")
            If fct > 0 Then dt.Rows.Add("", "Formação em Contexto de Trabalho (FCT)", "", 0, FormatNumber(fct, 0), "", "")
            Return dt
        End Function

        ''' <summary>The final project (PAP) and work placement (FCT) grades of a student in the course offer of a class.</summary>
        Public Function NotasPAPFCT(idTurma As Integer, idAluno As Integer) As Tuple(Of Double, Double)
            Dim lt = TurmasCurso(idTurma).ToArray()
            Dim pap = TurmaService.NotaNumero(PStr("SELECT nota FROM matriculaalunopap WHERE fk_aluno = @a AND fk_turma = ANY(@t) AND coalesce(nota, '') <> '' ORDER BY datanota DESC NULLS LAST LIMIT 1", "a", idAluno, "t", lt))
            Dim fct = TurmaService.NotaNumero(PStr("SELECT nota FROM matriculaalunofct WHERE fk_aluno = @a AND fk_turma = ANY(@t) AND coalesce(nota, '') <> '' ORDER BY dataclassificacao DESC NULLS LAST LIMIT 1", "a", idAluno, "t", lt))
            Return Tuple.Create(pap, fct)
        End Function

    End Module

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The modules concluded late (P016): graded in a school year after the year of the class
        ''' that offered them: Numero, Nome, Turma, Disciplina, Modulo, Nota, DataNota, AnoModulo,
        ''' AnoNota; of the class's students (only active enrolments with soSituacaoX; only grades
        ''' of the current school year with soCorrenteAno).
        ''' </summary>
        Public Function ImprimirRelacaoModulosConcluidosAtraso(idTurma As Integer, turmas As List(Of Integer), chavesMedias As List(Of String), idEscola As Integer, ordemNatural As Boolean,
                                                               soSituacaoX As Boolean, soCorrenteAno As Boolean, idAluno As Integer) As DataTable
            Dim dt = NovaTabela("ModulosConcluidosAtraso", "Numero:Int32", "Nome", "Turma", "Disciplina", "Modulo", "Nota", "DataNota", "AnoModulo:Int32", "AnoNota:Int32")
            Dim lt = If(turmas, New List(Of Integer)).Where(Function(t) t > 0).ToList()
            If Not lt.Contains(idTurma) Then lt.Add(idTurma)
            Dim anoTurma = PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
            For Each r As DataRow In PQ("SELECT coalesce(m.numeroordemturma, 0) AS num, coalesce(i.nome, '') AS nome, t.designacao AS turma, x.nomeextenso, mo.codigo, mo.numero, mo.designacao, " &
                                       "lmm.nota, lmm.datanota, t.anolectivo AS anomodulo, CASE WHEN extract(month FROM lmm.datanota) >= 9 THEN extract(year FROM lmm.datanota) ELSE extract(year FROM lmm.datanota) - 1 END::int AS anonota " &
                                       SqlNotas & "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                                       "WHERE m.fk_turma = ANY(@t) AND coalesce(lmm.nota, '') <> '' AND lmm.datanota IS NOT NULL AND (@al = 0 OR m.fk_aluno = @al) AND (NOT @sx OR coalesce(s.activa, true)) " &
                                       "AND m.fk_aluno IN (SELECT fk_aluno FROM matricula WHERE fk_turma = @tt) " &
                                       "ORDER BY i.nome, x.ordem, " & If(ordemNatural, "mo.numero", "mo.codigo"), "t", lt.ToArray(), "al", idAluno, "sx", soSituacaoX, "tt", idTurma).Rows
                If RI(r, "anonota") <= RI(r, "anomodulo") Then Continue For
                If soCorrenteAno AndAlso RI(r, "anonota") <> anoTurma Then Continue For
                dt.Rows.Add(RI(r, "num"), RS(r, "nome"), RS(r, "turma"), RS(r, "nomeextenso"), NomeModulo(r), RS(r, "nota"), Data(RDN(r, "datanota")), RI(r, "anomodulo"), RI(r, "anonota"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The modules in arrears of the students of a class (P018): modules of the class (and of
        ''' the earlier classes of its course offer, with anosAnteriores) without a passing grade
        ''' (by dataFim when given): IDAluno, Numero, Nome, Disciplina, Modulo, Turma.
        ''' </summary>
        Public Function ImprimirRelacaoAlunosModuloAtraso(idTurma As Integer, idEscola As Integer, ordemNatural As Boolean, soSituacaoX As Boolean, alunos As List(Of Integer),
                                                          porProcesso As Boolean, anosAnteriores As Boolean, Optional dataFim As Date = Nothing) As DataTable
            Dim dt = NovaTabela("AlunosModuloAtraso", "IDAluno:Int32", "Numero:Int32", "Nome", "Disciplina", "Modulo", "Turma")
            Dim lt = If(anosAnteriores, TurmasCurso(idTurma).Where(Function(t) t <= idTurma).ToList(), New List(Of Integer) From {idTurma})
            Dim fim = If(dataFim = Nothing, Date.MaxValue.Date, dataFim.Date)
            Dim modulos = PQ("SELECT dm.pk_distribuicaomodulo, mo.pk_modulocurricular, mo.codigo, mo.numero, mo.designacao, x.pk_disciplina, x.nomeextenso, x.ordem, t.designacao AS turma " &
                             "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular " &
                             "JOIN turma t ON t.pk_turma = x.fk_turma WHERE x.fk_turma = ANY(@t) ORDER BY x.ordem, x.nomeextenso, " & If(ordemNatural, "mo.numero, mo.codigo", "mo.codigo, mo.numero"), "t", lt.ToArray())
            Dim aprovados As New HashSet(Of String)
            For Each r As DataRow In PQ("SELECT m.fk_aluno, mo.pk_modulocurricular, lmm.nota, lmm.datanota " & SqlNotas & "WHERE m.fk_turma = ANY(@t) AND coalesce(lmm.nota, '') <> ''", "t", lt.ToArray()).Rows
                Dim d = RDN(r, "datanota")
                If TurmaService.NotaNumero(RS(r, "nota")) >= 9.5 AndAlso (Not d.HasValue OrElse d.Value.Date <= fim) Then aprovados.Add(RI(r, "fk_aluno") & "_" & RI(r, "pk_modulocurricular"))
            Next
            Dim filtro = PArr(alunos)
            For Each a As DataRow In PQ(SqlAlunosTurma & "WHERE m.fk_turma = @t AND (cardinality(@al::int[]) = 0 OR m.fk_aluno = ANY(@al)) ORDER BY m.numeroordemturma, i.nome", "t", idTurma, "al", filtro).Rows
                If soSituacaoX AndAlso Not RB(a, "activa") Then Continue For
                For Each m As DataRow In modulos.Rows
                    If aprovados.Contains(RI(a, "fk_aluno") & "_" & RI(m, "pk_modulocurricular")) Then Continue For
                    dt.Rows.Add(RI(a, "fk_aluno"), If(porProcesso, RI(a, "numeroprocesso"), RI(a, "numeroordemturma")), RS(a, "nome"), RS(m, "nomeextenso"), NomeModulo(m), RS(m, "turma"))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The means of the grades of the modules concluded (P017), per student: NumProcesso, Nome,
        ''' then for the sociocultural (SCul), scientific (Cient) and technical (Tec) components
        ''' and overall (Glb), the mean in each curricular year (1 to 3) and over the course (4).
        ''' With mediaPorModulos the mean is over the modules, else over the subjects' means; the
        ''' overall mean of the course only when every subject is concluded, unless mostraSempre.
        ''' </summary>
        Public Function ImprimirClassificacaoModulosConcluidos(idTurma As Integer, idEscola As Integer, mostraSempreMediaGlobal As Boolean, mediaPorModulos As Boolean) As DataTable
            Dim prefixos = {"SCul", "Cient", "Tec", "Glb"}
            Dim cols As New List(Of String) From {"NumProcesso:Int32", "Nome"}
            For Each p In prefixos
                For n = 1 To 4 : cols.Add(p & n) : Next
            Next
            Dim dt = NovaTabela("ClassificacaoModulos", cols.ToArray())
            Dim lt = TurmasCurso(idTurma)
            Dim notas = PQ("SELECT m.fk_aluno, x.fk_componenteformacao, x.pk_disciplina, coalesce(an.ordem, 0) AS ano, lmm.nota " & SqlNotas &
                           "LEFT JOIN anocurricular an ON an.pk_anocurricular = t.fk_ano WHERE m.fk_turma = ANY(@t) AND coalesce(lmm.nota, '') <> ''", "t", lt.ToArray())
            Dim media = Function(lista As IEnumerable(Of DataRow)) As String
                            Dim l = lista.Where(Function(r) TurmaService.NotaNumero(RS(r, "nota")) >= 9.5).ToList()
                            ' Every value is a number (the report parses each with the invariant culture): 0 where there is no average.
                            If l.Count = 0 Then Return "0"
                            Dim v = If(mediaPorModulos, l.Average(Function(r) TurmaService.NotaNumero(RS(r, "nota"))),
                                       l.GroupBy(Function(r) RI(r, "pk_disciplina")).Average(Function(g) g.Average(Function(r) TurmaService.NotaNumero(RS(r, "nota")))))
                            Return v.ToString("0.0", Globalization.CultureInfo.InvariantCulture)
                        End Function
            For Each a As DataRow In AlunosPauta(idTurma, False).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim doAluno = notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "fk_aluno") = idA).ToList()
                Dim row = dt.NewRow()
                row("NumProcesso") = RI(a, "numeroprocesso") : row("Nome") = RS(a, "nome")
                For c = 0 To 3
                    Dim comp = c + 1
                    Dim daComp = If(c = 3, doAluno, doAluno.Where(Function(r) RI(r, "fk_componenteformacao") = comp).ToList())
                    For n = 1 To 3
                        Dim ano = n
                        row(prefixos(c) & n) = media(daComp.Where(Function(r) RI(r, "ano") = ano))
                    Next
                    Dim todos = daComp.All(Function(r) TurmaService.NotaNumero(RS(r, "nota")) >= 9.5)
                    row(prefixos(c) & 4) = If(mostraSempreMediaGlobal OrElse todos, media(daComp), "0")
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

        ''' <summary>The certificate of qualifications (P015): the student's subjects and modules over the classes given (see TabelaCertificado).</summary>
        Public Function ImprimirCertidaoHabilitacoes(turmas As List(Of Integer), idAluno As Integer, ds As DataSet, ordemNatural As Boolean, anoCurricular123 As Boolean) As DataTable
            Dim idTurma = If(turmas, New List(Of Integer)).Where(Function(t) t > 0).DefaultIfEmpty(0).Last()
            Dim pf = NotasPAPFCT(idTurma, idAluno)
            Return TabelaCertificado(idTurma, idAluno, True, pf.Item1, pf.Item2, False, ordemNatural, turmas)
        End Function

        ''' <summary>The qualifications record (P035): the student's subjects and modules over the course offer of the class.</summary>
        Public Function ImprimirFichaHabilitacoes(idAluno As Integer, processo As Integer, idTurma As Integer, idEscola As Integer, ordemNatural As Boolean, anoCurricular123 As Boolean,
                                                  codigoMISI As String) As DataTable
            Dim pf = NotasPAPFCT(idTurma, idAluno)
            Return TabelaCertificado(idTurma, idAluno, True, pf.Item1, pf.Item2, True, ordemNatural)
        End Function

        ''' <summary>The certificate's table of subjects (P019): subjects, with modules when comCarga; the PAP and FCT grades given.</summary>
        Public Function ImprimirMapa019(idTurma As Integer, idAluno As Integer, idEscola As Integer, pap As Double, fct As Double, ordemNatural As Boolean, comCarga As Boolean,
                                        anoCurricular123 As Boolean, comModulosSemNotas As Boolean, codigoMISI As String, novoModelo As Boolean) As DataTable
            Return TabelaCertificado(idTurma, idAluno, comCarga, pap, fct, comModulosSemNotas, ordemNatural)
        End Function

        ''' <summary>
        ''' The behaviour records of enrolments of a class between two dates (P030): Numero, Nome,
        ''' Data, Professor, Descricao.
        ''' </summary>
        Public Function ImprimirComportamentoAluno(matriculas As List(Of Integer), idTurma As Integer, dataDe As Date, dataAte As Date) As DataTable
            Return Comportamentos(matriculas, idTurma, 0, dataDe, dataAte)
        End Function

        ''' <summary>The behaviour records written by a teacher in a school year (P031), as ImprimirComportamentoAluno.</summary>
        Public Function ImprimirComportamentoDocente(idProfessor As Integer, anoLectivo As Integer, matriculas As List(Of Integer), idTurma As Integer, anoCurricular123 As Boolean) As DataTable
            Return Comportamentos(matriculas, idTurma, idProfessor, New Date(anoLectivo, 9, 1), New Date(anoLectivo + 1, 8, 31, 23, 59, 59))
        End Function

        Private Function Comportamentos(matriculas As List(Of Integer), idTurma As Integer, idProfessor As Integer, dataDe As Date, dataAte As Date) As DataTable
            Dim dt = NovaTabela("Comportamento", "Numero:Int32", "Nome", "Data", "Professor", "Descricao")
            For Each r As DataRow In PQ("SELECT coalesce(m.numeroordemturma, 0) AS num, coalesce(i.nome, '') AS nome, c.data, coalesce(p.nome, '') AS professor, coalesce(c.descricao, '') AS descricao " &
                                       "FROM comportamento c JOIN matricula m ON m.pk_matricula = c.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                                       "LEFT JOIN professor p ON p.pk_professor = c.fk_professor WHERE (cardinality(@m::int[]) = 0 OR c.fk_matricula = ANY(@m)) " &
                                       "AND (@t = 0 OR coalesce(c.fk_turma, m.fk_turma) = @t) AND (@p = 0 OR c.fk_professor = @p) AND c.data >= @de AND c.data <= @ate " &
                                       "ORDER BY m.numeroordemturma, i.nome, c.data", "m", PArr(matriculas), "t", idTurma, "p", idProfessor, "de", dataDe, "ate", dataAte).Rows
                dt.Rows.Add(RI(r, "num"), RS(r, "nome"), Data(RDN(r, "data")), RS(r, "professor"), RS(r, "descricao"))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The hours taught per teacher in each class between two dates (P034): a table with
        ''' NomeDocente, HorasTurma1..HorasTurmaN (the classes in the order given) and Total, and
        ''' the joint lessons of this call ("teacher#date#start" keys: a teacher's lesson at the
        ''' same time in several classes). A joint lesson already in aulasConjuntas (counted by an
        ''' earlier call) is left out; only external teachers with soExternos; work placement
        ''' (FCT) lessons only with incluirFCT.
        ''' </summary>
        Public Function ImprimirHorasTurmas(turmas As List(Of Integer), dataDe As Date, dataAte As Date, anoLectivo As Integer, idEscola As Integer, nomeReduzido As Boolean,
                                            porHoraInicioFim As Boolean, aulasConjuntas As List(Of String), soExternos As Boolean, incluirFCT As Boolean, codigoMISI As String) As Tuple(Of DataTable, List(Of String))
            Dim lt = If(turmas, New List(Of Integer))
            Dim cols As New List(Of String) From {"NomeDocente"}
            For i = 1 To lt.Count : cols.Add("HorasTurma" & i & ":Double") : Next
            cols.Add("Total:Double")
            Dim dt = NovaTabela("HorasTurmas", cols.ToArray())
            Dim anteriores As New HashSet(Of String)(If(aulasConjuntas, New List(Of String)))
            Dim minutos = MinutosTurma(lt.FirstOrDefault())
            Dim rows = PQ("SELECT ps.fk_turma, ps.fk_professor, " & If(nomeReduzido, "coalesce(nullif(p.nomereduzido, ''), p.nome, '')", "coalesce(p.nome, '')") & " AS professor, " &
                          "to_char(ps.datasumario, 'YYYYMMDD') AS dia, coalesce(ps.horainicio, '') AS inicio, " & SqlHorasSumario & " AS horas " & SqlSumarios &
                          "WHERE ps.fk_turma = ANY(@t) AND ps.datasumario >= @de AND ps.datasumario < @ate::date + 1 AND (NOT @ext OR coalesce(p.externo, false)) " &
                          "AND (@fct OR coalesce(x.nomeextenso, '') NOT ILIKE '%FCT%') ORDER BY 3",
                          "t", PArr(lt), "de", dataDe, "ate", dataAte, "ext", soExternos, "fct", incluirFCT, "hif", porHoraInicioFim, "min", minutos)
            Dim chave = Function(r As DataRow) RI(r, "fk_professor") & "#" & RS(r, "dia") & "#" & RS(r, "inicio")
            Dim conjuntas = rows.Rows.Cast(Of DataRow)().Where(Function(r) RS(r, "inicio") <> "").GroupBy(chave).Where(Function(g) g.Select(Function(r) RI(r, "fk_turma")).Distinct().Count() > 1).Select(Function(g) g.Key).ToList()
            Dim linhas As New Dictionary(Of String, DataRow)
            For Each r As DataRow In rows.Rows
                If anteriores.Contains(chave(r)) Then Continue For
                Dim nome = RS(r, "professor")
                If Not linhas.ContainsKey(nome) Then
                    Dim nr = dt.NewRow()
                    nr("NomeDocente") = nome
                    For i = 1 To lt.Count : nr("HorasTurma" & i) = 0.0 : Next
                    nr("Total") = 0.0
                    dt.Rows.Add(nr) : linhas(nome) = nr
                End If
                Dim row = linhas(nome)
                Dim col = "HorasTurma" & (lt.IndexOf(RI(r, "fk_turma")) + 1)
                row(col) = Math.Round(CDbl(row(col)) + RD(r, "horas"), 2)
                row("Total") = Math.Round(CDbl(row("Total")) + RD(r, "horas"), 2)
            Next
            Return Tuple.Create(dt, conjuntas)
        End Function

        ''' <summary>
        ''' The means of the sociocultural and scientific training (P029) of the courses of the
        ''' data set's first table (columns PK_Turma1..3, Designacao): Curso, Turma, NumAlunos,
        ''' MediaSociocultural, MediaCientifica, MediaFSC.
        ''' </summary>
        Public Function ImprimirMapaMediasFSC(ds As DataSet, anoLectivo As Integer) As DataTable
            Dim dt = NovaTabela("MediasFSC", "Curso", "Turma", "NumAlunos:Int32", "MediaSociocultural", "MediaCientifica", "MediaFSC")
            If ds Is Nothing OrElse ds.Tables.Count = 0 Then Return dt
            For Each c As DataRow In ds.Tables(0).Rows
                Dim curso = ""
                For Each nome In {"Designacao", "Curso", "NomeCurso", "Nome"}
                    If c.Table.Columns.Contains(nome) AndAlso Not IsDBNull(c(nome)) Then curso = CStr(c(nome)) : Exit For
                Next
                For Each col In {"PK_Turma1", "PK_Turma2", "PK_Turma3"}
                    If Not c.Table.Columns.Contains(col) OrElse IsDBNull(c(col)) OrElse CInt(c(col)) = 0 Then Continue For
                    Dim idT = CInt(c(col))
                    Dim r = PQ("SELECT (SELECT designacao FROM turma WHERE pk_turma = @t) AS turma, (SELECT count(*) FROM matricula WHERE fk_turma = @t) AS n, " &
                               "avg(CASE WHEN x.fk_componenteformacao = 1 THEN replace(lmm.nota, ',', '.')::numeric END) AS sc, " &
                               "avg(CASE WHEN x.fk_componenteformacao = 2 THEN replace(lmm.nota, ',', '.')::numeric END) AS ci, " &
                               "avg(CASE WHEN x.fk_componenteformacao IN (1, 2) THEN replace(lmm.nota, ',', '.')::numeric END) AS fsc " &
                               SqlNotas & "WHERE m.fk_turma = @t AND lmm.nota ~ '^[0-9]+([.,][0-9]+)?$'", "t", idT).Rows(0)
                    dt.Rows.Add(curso, RS(r, "turma"), RI(r, "n"), If(IsDBNull(r("sc")), "", RD(r, "sc").ToString("0.0")), If(IsDBNull(r("ci")), "", RD(r, "ci").ToString("0.0")),
                                If(IsDBNull(r("fsc")), "", RD(r, "fsc").ToString("0.0")))
                Next
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The comparison of the modules of the subjects of a class (P033): Disciplina,
        ''' ModulosPrevistos, ModulosLeccionados (with lessons), ModulosAvaliados (with a grade),
        ''' ModulosConcluidos (every student with a pass), Percentagem (concluded of planned).
        ''' </summary>
        Public Function ImprimirMapaComparativoModulos(idTurma As Integer, idEscola As Integer, anoLectivo As Integer, ordemNatural As Boolean, codigoMISI As String) As DataTable
            Dim dt = NovaTabela("ComparativoModulos", "Disciplina", "ModulosPrevistos:Int32", "ModulosLeccionados:Int32", "ModulosAvaliados:Int32", "ModulosConcluidos:Int32", "Percentagem:Double")
            For Each r As DataRow In PQ("SELECT x.nomeextenso, count(*) AS previstos, " &
                                       "count(*) FILTER (WHERE EXISTS (SELECT 1 FROM professorsumario ps WHERE ps.fk_distribuicaomodulo = dm.pk_distribuicaomodulo)) AS leccionados, " &
                                       "count(*) FILTER (WHERE EXISTS (SELECT 1 FROM linhamatriculamodulo l WHERE l.fk_distribuicaomodulo = dm.pk_distribuicaomodulo AND coalesce(l.nota, '') <> '')) AS avaliados, " &
                                       "count(*) FILTER (WHERE EXISTS (SELECT 1 FROM linhamatriculamodulo l WHERE l.fk_distribuicaomodulo = dm.pk_distribuicaomodulo) AND NOT EXISTS (SELECT 1 FROM linhamatriculamodulo l " &
                                       "  WHERE l.fk_distribuicaomodulo = dm.pk_distribuicaomodulo AND NOT (l.nota ~ '^[0-9]+([.,][0-9]+)?$' AND replace(l.nota, ',', '.')::numeric >= 9.5))) AS concluidos " &
                                       "FROM distribuicaomodulo dm JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = dm.fk_ofertacurricular WHERE x.fk_turma = @t " &
                                       "GROUP BY x.nomeextenso, x.ordem ORDER BY x.ordem, 1", "t", idTurma).Rows
                dt.Rows.Add(RS(r, "nomeextenso"), RI(r, "previstos"), RI(r, "leccionados"), RI(r, "avaliados"), RI(r, "concluidos"),
                            If(RI(r, "previstos") > 0, Math.Round(RI(r, "concluidos") * 100.0 / RI(r, "previstos"), 1), 0))
            Next
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.Profissional

    ''' <summary>The certificate (P019, 2022 model) of a professional course.</summary>
    Partial Public Class P019

        ''' <summary>The certificate's table of subjects and modules (see the professional ImpressoesService.ImprimirMapa019); comModulos adds the modules.</summary>
        Public Function ImprimirMapa0192022(idTurma As Integer, idAluno As Integer, idEscola As Integer, pap As Double, fct As Double, ordemNatural As Boolean, comCarga As Boolean,
                                            anoCurricular123 As Boolean, comModulosSemNotas As Boolean, codigoMISI As String, novoModelo As Boolean, comModulos As Boolean) As DataTable
            Return InovarProfissionalDAL.DAL.CertificadoProfissional.TabelaCertificado(idTurma, idAluno, comModulos, pap, fct, comModulosSemNotas, ordemNatural)
        End Function

    End Class

End Namespace
