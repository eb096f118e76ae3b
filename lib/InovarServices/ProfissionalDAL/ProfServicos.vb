Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    ''' <summary>Enrolments of the professional courses.</summary>
    Partial Public Class MatriculaService

        ''' <summary>Class and enrolment of a student in a school year (in the class given, when not 0): {idTurma, idMatricula}, empty when none.</summary>
        Public Function DaDadosMatriculaAluno(idAluno As Integer, anoLectivo As Integer, idTurma As Integer) As List(Of Integer)
            ' The latest enrolment wins because rows are sorted by descending key and cut to one.
            ' With idTurma 0, the "@t = 0" branch makes the class test always true, so any class
            ' of that school year qualifies.
            Dim dt = PQ("SELECT m.fk_turma, m.pk_matricula FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a AND t.anolectivo = @y " &
                        "AND (@t = 0 OR m.fk_turma = @t) ORDER BY m.pk_matricula DESC LIMIT 1", "a", idAluno, "y", anoLectivo, "t", idTurma)
            ' No enrolment gives an empty list rather than {0, 0}, so callers must check Count
            ' before reading index 0 or 1.
            If dt.Rows.Count = 0 Then Return New List(Of Integer)
            Return New List(Of Integer) From {RI(dt.Rows(0), "fk_turma"), RI(dt.Rows(0), "pk_matricula")}
        End Function

        ''' <summary>The enrolment of a student in a class (the grouped enrolment keys, "1,2", narrow the search when given).</summary>
        Public Function DaIDMatriculaAluno(idAluno As Integer, idTurma As Integer, idsAgrupados As String) As Integer
            ' An empty or null group text turns into an empty array, which the query below treats
            ' as "no narrowing".
            Dim ids = ParseIds(idsAgrupados)
            ' When the group array is empty, cardinality is 0 and only student and class are
            ' matched. Otherwise the enrolment key must also be in the group; with groups "5,8"
            ' only enrolments 5 or 8 qualify. Among the matches the highest key is taken.
            Return PInt("SELECT pk_matricula FROM matricula WHERE fk_aluno = @a AND fk_turma = @t AND (cardinality(@g::int[]) = 0 OR pk_matricula = ANY(@g)) ORDER BY pk_matricula DESC LIMIT 1",
                        "a", idAluno, "t", idTurma, "g", ids)
        End Function

        ''' <summary>
        ''' Parses a list of keys separated by commas, semicolons or '#', as written by
        ''' CheckMultiplaMatricTurma_GetAgrupMatricula. Pieces are trimmed and non-numeric ones
        ''' dropped, so " 5; x#8 " gives {5, 8}. Null or blank text gives an empty array, which the
        ''' callers' queries read as "no filter".
        ''' </summary>
        Friend Shared Function ParseIds(texto As String) As Integer()
            ' If() turns Nothing into "" so Split never runs on a null reference, and
            ' RemoveEmptyEntries discards the gaps left by doubled or trailing separators.
            Return If(texto, "").Split({","c, ";"c, "#"c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim()).Where(Function(x) IsNumeric(x)).Select(Function(x) CInt(x)).ToArray()
        End Function

        ''' <summary>The enrolment of a student in a school year (the most recent; with soActiva only an active one).</summary>
        Public Function DaIDMatriculaAlunoAnoLectivo(idAluno As Integer, anoLectivo As Integer, soActiva As Boolean) As Integer
            ' The LEFT JOIN keeps enrolments that have no situation row. Through coalesce such an
            ' enrolment counts as active, so with soActiva it is still accepted. Without soActiva,
            ' "NOT @s" is true and the situation is ignored.
            Return PInt("SELECT m.pk_matricula FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaomatricula " &
                        "WHERE m.fk_aluno = @a AND t.anolectivo = @y AND (NOT @s OR coalesce(s.activa, true)) ORDER BY m.pk_matricula DESC LIMIT 1", "a", idAluno, "y", anoLectivo, "s", soActiva)
        End Function

        ''' <summary>"situation#date" of an enrolment (situation key; date dd-MM-yyyy, or dd/MM/yyyy when comTraco is False).</summary>
        Public Function DaDadosSituacaoAlunoPelaMatricula(idMatricula As Integer, comTraco As Boolean) As String
            ' coalesce turns a missing situation into 0, so the key part of the result is always a
            ' number.
            Dim dt = PQ("SELECT coalesce(fk_situacaomatricula, 0) AS s, datasituacao FROM matricula WHERE pk_matricula = @m", "m", idMatricula)
            ' An unknown enrolment gives "0#", the same shape as an enrolment with no situation
            ' and no date, so callers splitting on '#' still get two parts.
            If dt.Rows.Count = 0 Then Return "0#"
            Dim d = RDN(dt.Rows(0), "datasituacao")
            ' With situation 3 and a stored date the result is "3#dd-MM-yyyy", or with slashes
            ' when comTraco is False. With no date it is "3#".
            Return RI(dt.Rows(0), "s") & "#" & If(d.HasValue, d.Value.ToString(If(comTraco, "dd-MM-yyyy", "dd/MM/yyyy")), "")
        End Function

        ''' <summary>The social support (ASE) level of the enrolment.</summary>
        Public Function GetEscalaoAseDoAluno(idMatricula As Integer) As String
            ' The level is stored as a number and turned into a letter below.
            Dim v = PS("SELECT escalaoase FROM matricula WHERE pk_matricula = @m", "m", idMatricula)
            ' A missing value or 0 means no level and gives an empty string.
            If v Is Nothing OrElse CInt(v) = 0 Then Return ""
            ' The level counts letters from A: 1 gives "A", 2 gives "B", 3 gives "C".
            Return Chr(Asc("A"c) + CInt(v) - 1)
        End Function

        ''' <summary>The guardians of the enrolments given.</summary>
        Public Function GetPKEncarregadoEducacao(idsMatricula As List(Of Integer)) As List(Of Integer)
            ' DISTINCT gives one key per guardian even when several enrolments share one.
            ' Enrolments without a guardian are left out, so the result can be shorter than the
            ' input or empty.
            Return PInts("SELECT DISTINCT fk_encarregadoeducacao FROM matricula WHERE pk_matricula = ANY(@m) AND fk_encarregadoeducacao IS NOT NULL", "m", PArr(idsMatricula))
        End Function

        ''' <summary>
        ''' A guardian's data by key (the text kept in matricula.encarregadoeducacao): {key, name,
        ''' address, phone, postal code 4, postal code 3, locality, e-mail}; empty when unknown.
        ''' </summary>
        Public Function DaDadosEncarregadoEducacao(idEncarregado As Object) As List(Of String)
            Dim id As Integer
            ' The key may come in as any object, such as the stored text. Anything that does not
            ' parse as an integer gives an empty list, the same as an unknown guardian.
            If idEncarregado Is Nothing OrElse Not Integer.TryParse(CStr(idEncarregado), id) Then Return New List(Of String)
            Dim dt = PQ("SELECT pk_encarregadoeducacao, nome, morada, telefone, codigopostal, localidade, email FROM encarregadoeducacao WHERE pk_encarregadoeducacao = @e", "e", id)
            If dt.Rows.Count = 0 Then Return New List(Of String)
            Dim r = dt.Rows(0)
            ' The postal code is split on its hyphen into its two parts. A code such as "1000-100"
            ' gives "1000" and "100". A code without a hyphen leaves the whole text in the first
            ' part and "" in the second.
            Dim cp = RS(r, "codigopostal").Split("-"c)
            ' The order of the eight items is the contract with callers, who read them by index.
            ' The key is echoed back as parsed text.
            Return New List(Of String) From {CStr(id), RS(r, "nome"), RS(r, "morada"), RS(r, "telefone"), cp(0).Trim(), If(cp.Length > 1, cp(1).Trim(), ""), RS(r, "localidade"), RS(r, "email")}
        End Function

        ''' <summary>The subjects of the class's grade sheet, "id#short name", by order; the work placement subject (internal code "2") only with incluirFCT.</summary>
        Public Function DaListaDisciplinasPautaTurma(idTurma As Integer, incluirFCT As Boolean) As List(Of String)
            ' The prefix query supplies the aliases oc, mc and d that this WHERE and ORDER BY use.
            ' When incluirFCT is false, subjects with internal code '2' are removed; coalesce
            ' keeps subjects with no internal code. Each label is "id#sigla", falling back to the
            ' full name when the short name is empty.
            Return PQ(SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND (@f OR coalesce(d.codigointerno, '') <> '2') ORDER BY mc.ordem, d.nomeextenso", "t", idTurma, "f", incluirFCT) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "pk_disciplina") & "#" & If(RS(r, "sigla") <> "", RS(r, "sigla"), RS(r, "nomeextenso"))).ToList()
        End Function

        ''' <summary>The subject offers of a class, "offer#subject", by order.</summary>
        Public Function DaListaValoresOfertaCurricular(idTurma As Integer) As List(Of String)
            ' Uses the same prefix query and order as DaListaDisciplinasPautaTurma, so the two
            ' lists line up subject by subject. Here the work placement is not filtered out and
            ' the offer key leads each item.
            Return PQ(SqlDisciplinasOferta & "WHERE oc.fk_turma = @t ORDER BY mc.ordem, d.nomeextenso", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "pk_ofertacurricular") & "#" & RI(r, "pk_disciplina")).ToList()
        End Function

        ''' <summary>
        ''' Delegates to a new CursoService instance so that callers of the enrolment service get
        ''' the training component of a shift offer without holding a course service.
        ''' </summary>
        Public Function DaIDComponenteFormacaoPelaOfertaTurno(idOfertaTurno As Integer) As Integer
            Return New CursoService().DaIDComponenteFormacaoPelaOfertaTurno(idOfertaTurno)
        End Function

        ''' <summary>The modules of a subject in a class: Pk_ModuloCurricular, Codigo, Designacao, Pk_DistribuicaoModulo (natural order by number, else by offer order).</summary>
        Public Function DaModulosTurmaDisciplina(idTurma As Integer, idDisciplina As Integer, ordemNatural As Boolean, idEscola As Integer) As DataTable
            ' The quoted aliases keep the mixed-case column names that callers read from the
            ' DataTable. Otherwise PostgreSQL folds them to lower case. With ordemNatural the
            ' modules follow their number, then code; otherwise they follow the distribution order
            ' set for the offer, then number.
            Return PQ("SELECT mo.pk_modulocurricular AS ""Pk_ModuloCurricular"", coalesce(mo.codigo, '') AS ""Codigo"", coalesce(mo.designacao, '') AS ""Designacao"", dm.pk_distribuicaomodulo AS ""Pk_DistribuicaoModulo"" " &
                      "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                      "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                      "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE oc.fk_turma = @t AND mc.fk_disciplina = @d " &
                      If(ordemNatural, "ORDER BY mo.numero, mo.codigo", "ORDER BY dm.ordem, mo.numero"), "t", idTurma, "d", idDisciplina)
        End Function

        ''' <summary>The modules of a student's subject over all the years of the course, with grade and date.</summary>
        Public Function DaModulosMatriculaDisciplinaDosAnosTurmas(idLinhaMatricula As Integer, idOfertaCurricular As Integer, idAluno As Integer, idDisciplina As Integer,
                                                                 soComNota As Boolean, anoCurricular123 As Boolean) As List(Of DTOMatriculaDeAlunoEmModulo)
            ' The student is matched through every enrolment they have, not one class, so modules
            ' from all years of the course come back together, ordered by module number and code.
            ' With soComNota, rows whose grade is null or empty are dropped. The date is formatted
            ' dd-MM-yyyy, or "" when absent.
            Return PQ("SELECT lmm.pk_linhamatriculamodulo, coalesce(mo.codigo, '') || ' - ' || coalesce(mo.designacao, '') AS modulo, lmm.nota, lmm.datanota " &
                      "FROM matricula m JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula JOIN linhamatriculamodulo lmm ON lmm.fk_linhamatricula = lm.pk_linhamatricula " &
                      "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                      "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                      "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular " &
                      "WHERE m.fk_aluno = @a AND mc.fk_disciplina = @d AND (NOT @n OR coalesce(lmm.nota, '') <> '') ORDER BY mo.numero, mo.codigo",
                      "a", idAluno, "d", idDisciplina, "n", soComNota).Rows.Cast(Of DataRow)().Select(Function(r) New DTOMatriculaDeAlunoEmModulo With {
                          .PK_LinhaMatriculaModulo = RI(r, "pk_linhamatriculamodulo"), .Modulo = RS(r, "modulo"), .Nota = RS(r, "nota"),
                          .DataNota = If(RDN(r, "datanota").HasValue, RDN(r, "datanota").Value.ToString("dd-MM-yyyy"), "")}).ToList()
        End Function

    End Class

    Partial Public Class MatriculaServiceNew

        ''' <summary>The subject offers of a class without the subject given (e.g. the work placement), "offer#subject".</summary>
        Public Function DaListaValoresOfertaCurricular_SemFCT(idTurma As Integer, idDisciplinaExcluir As Integer) As List(Of String)
            ' Unlike DaListaDisciplinasPautaTurma, the excluded subject is chosen by its key, not
            ' by internal code, so any one subject can be left out. The output has the same
            ' "offer#subject" shape as DaListaValoresOfertaCurricular.
            Return PQ(SqlDisciplinasOferta & "WHERE oc.fk_turma = @t AND d.pk_disciplina <> @x ORDER BY mc.ordem, d.nomeextenso", "t", idTurma, "x", idDisciplinaExcluir) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "pk_ofertacurricular") & "#" & RI(r, "pk_disciplina")).ToList()
        End Function

        ''' <summary>Whether the student has several enrolments in the class grouped together; then the keys of the group, "1,2".</summary>
        Public Function CheckMultiplaMatricTurma_GetAgrupMatricula(idTurma As Integer, idAluno As Integer) As Tuple(Of Boolean, String)
            ' The self-join collects every enrolment sharing a group value with the student's
            ' enrolments in the class. With two grouped enrolments 5 and 8 the rows are 5, 5, 8,
            ' 8, hence the Distinct.
            Dim ids = PInts("SELECT m2.pk_matricula FROM matricula m JOIN matricula m2 ON m2.agrupamatricula = m.agrupamatricula " &
                            "WHERE m.fk_turma = @t AND m.fk_aluno = @a AND m.agrupamatricula IS NOT NULL ORDER BY 1", "t", idTurma, "a", idAluno).Distinct().ToList()
            ' Continuing the example, the result is (True, "5,8"). A lone grouped enrolment gives
            ' (False, "5"), and no grouped enrolment gives (False, ""). The key text is the format
            ' ParseIds reads.
            Return Tuple.Create(ids.Count > 1, String.Join(",", ids))
        End Function

        ''' <summary>The observations of the student's enrolments in the class.</summary>
        Public Function GetObservacoesMatriculas_ParaReports(idAluno As Integer, idTurma As Integer) As String
            ' Empty or null observations are skipped in the query, and the rest are trimmed and
            ' joined with single spaces in enrolment key order. The result is "" when there are
            ' none.
            Return String.Join(" ", PQ("SELECT observacoes FROM matricula WHERE fk_aluno = @a AND fk_turma = @t AND coalesce(observacoes, '') <> '' ORDER BY pk_matricula", "a", idAluno, "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RS(r, "observacoes").Trim()))
        End Function

    End Class

    ''' <summary>Qualifications (certificates) of the professional courses.</summary>
    Partial Public Class HabilitacaoService

        ''' <summary>
        ''' True when any qualification on any enrolment of the student has the declei139 flag set,
        ''' whatever the class or year.
        ''' </summary>
        Public Function checkHabilitacaoDecLei139(idAluno As Integer) As Boolean
            Return PInt("SELECT count(*) FROM habilitacao h JOIN matricula m ON m.pk_matricula = h.fk_matricula WHERE m.fk_aluno = @a AND h.declei139", "a", idAluno) > 0
        End Function

        ''' <summary>
        ''' Per enrolment line, the grade is the rounded average of the module grades that look
        ''' numeric, such as "12", "12.5" or "12,5". The comma is replaced so the cast accepts it,
        ''' and text grades are ignored. Lines with no numeric grade get a null average. The string
        ''' ends open so callers can append a WHERE clause.
        ''' </summary>
        Private Const SqlDisciplinasAluno As String =
            "SELECT lm.pk_linhamatricula, x.pk_ofertacurricular, x.pk_disciplina, x.nomeextenso, x.sigla, x.fk_componenteformacao, x.componente, x.ordem, x.ano, m.fk_turma, m.fk_aluno, " &
            "(SELECT round(avg(CASE WHEN lmm.nota ~ '^[0-9]+([.,][0-9]+)?$' THEN replace(lmm.nota, ',', '.')::numeric END), 0) FROM linhamatriculamodulo lmm WHERE lmm.fk_linhamatricula = lm.pk_linhamatricula) AS nota " &
            "FROM matricula m JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
            "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular "

        ''' <summary>
        ''' Widens the search from the class to the classes of its course as the turma service lists
        ''' them, dropping non-positive keys and adding the class itself when missing. idAluno 0
        ''' disables the student filter, and empty group text disables the enrolment filter.
        ''' </summary>
        Private Function DisciplinasAluno(idTurma As Integer, idAluno As Integer, idsAgrupados As String) As DataTable
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0).Where(Function(x) x > 0).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            Dim ids = MatriculaService.ParseIds(idsAgrupados)
            Return PQ(SqlDisciplinasAluno & "WHERE m.fk_turma = ANY(@t) AND (@a = 0 OR m.fk_aluno = @a) AND (cardinality(@g::int[]) = 0 OR m.pk_matricula = ANY(@g)) ORDER BY x.ordem, x.nomeextenso, x.ano",
                      "t", PArr(turmas), "a", idAluno, "g", ids)
        End Function

        ''' <summary>
        ''' The subjects of a student over the course of the class (all students with idAluno 0):
        ''' PK_LinhaMatricula, PK_OfertaCurricular, PK_Disciplina, NomeExtenso, NomeAbreviado,
        ''' FK_ComponenteFormacao, ComponenteFormacao, Ano, Nota (average of the module grades), ClassificacaoFinal (the same as a number, 0 for none).
        ''' </summary>
        Public Function DaListaDisciplinasHabilitacoesDataTable(idTurma As Integer, idAluno As Integer, idEscola As Integer, codigoMISI As String, idsAgrupados As String) As DataTable
            ' The table's columns are fixed here so that the rows added below match them by
            ' position.
            Dim dt = NovaTabela("DisciplinasHabilitacoes", "PK_LinhaMatricula:Int32", "PK_OfertaCurricular:Int32", "PK_Disciplina:Int32", "NomeExtenso", "NomeAbreviado",
                                "FK_ComponenteFormacao:Int32", "ComponenteFormacao", "Ano:Int32", "Nota", "ClassificacaoFinal:Int32")
            ' Holds the subject keys already added, used only when listing all students.
            Dim vistos As New HashSet(Of Integer)
            For Each r As DataRow In DisciplinasAluno(idTurma, idAluno, idsAgrupados).Rows
                ' With idAluno 0, only the first row of each subject is kept. Because rows are
                ' sorted by order, name and year, that is its earliest year. For a single student
                ' every row is kept, one per year and enrolment line.
                If idAluno = 0 AndAlso Not vistos.Add(RI(r, "pk_disciplina")) Then Continue For
                ' The average is already rounded, so CInt is exact. A grade of 13.6 becomes 14 and
                ' gives "14" and 14. A null average gives "" and 0.
                dt.Rows.Add(RI(r, "pk_linhamatricula"), RI(r, "pk_ofertacurricular"), RI(r, "pk_disciplina"), RS(r, "nomeextenso"), RS(r, "sigla"),
                            RI(r, "fk_componenteformacao"), RS(r, "componente"), RI(r, "ano"), If(IsDBNull(r("nota")), "", CStr(CInt(r("nota")))), If(IsDBNull(r("nota")), 0, CInt(r("nota"))))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Wraps the DataTable version into DTOs. ClassificacaoFinal is recomputed from the Nota
        ''' text through TurmaService.NotaNumero instead of being copied from the table's own
        ''' ClassificacaoFinal column.
        ''' </summary>
        Public Function DaListaDisciplinasHabilitacoes(idTurma As Integer, idAluno As Integer, idEscola As Integer, codigoMISI As String, idsAgrupados As String) As List(Of DTODisciplinasHabilitacoes)
            Return DaListaDisciplinasHabilitacoesDataTable(idTurma, idAluno, idEscola, codigoMISI, idsAgrupados).Rows.Cast(Of DataRow)().Select(Function(r) New DTODisciplinasHabilitacoes With {
                .PK_LinhaMatricula = RI(r, "PK_LinhaMatricula"), .Pk_OfertaCurricular = RI(r, "PK_OfertaCurricular"), .Pk_Disciplina = RI(r, "PK_Disciplina"),
                .NomeExtenso = RS(r, "NomeExtenso"), .Nota = RS(r, "Nota"), ._FKComponenteFormacao = RI(r, "FK_ComponenteFormacao"),
                .ClassificacaoFinal = TurmaService.NotaNumero(RS(r, "Nota"))}).ToList()
        End Function

        ''' <summary>Book and sheet of the student's qualification record: {book, sheet}.</summary>
        Public Function GetLivroFolhaTermos(idAluno As Integer) As List(Of String)
            ' Only the newest qualification by key counts, across all of the student's enrolments.
            Dim dt = PQ("SELECT h.termolivro, h.termofolha FROM habilitacao h JOIN matricula m ON m.pk_matricula = h.fk_matricula WHERE m.fk_aluno = @a ORDER BY h.pk_habilitacao DESC LIMIT 1", "a", idAluno)
            ' No qualification still gives two empty items, so callers can read indexes 0 and 1
            ' without a check.
            If dt.Rows.Count = 0 Then Return New List(Of String) From {"", ""}
            Return New List(Of String) From {RS(dt.Rows(0), "termolivro"), RS(dt.Rows(0), "termofolha")}
        End Function

        ''' <summary>The date of the final project (PAP) grade of the student in the course of the class, dd-MM-yyyy.</summary>
        Public Function DaDataNotaPAPAlunoTurma(idAluno As Integer, idTurma As Integer) As String
            ' The course's classes plus the class given form the set searched. A class listed
            ' twice does no harm inside ANY.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0)
            turmas.Add(idTurma)
            ' max picks the latest grade date if the student has PAP rows in more than one class
            ' of the course.
            Dim o = PS("SELECT max(datanota) FROM matriculaalunopap WHERE fk_aluno = @a AND fk_turma = ANY(@t)", "a", idAluno, "t", PArr(turmas))
            ' An empty result gives ""; otherwise the date is formatted dd-MM-yyyy.
            Return If(o Is Nothing, "", CDate(o).ToString("dd-MM-yyyy"))
        End Function

        ''' <summary>The companies of the student's work placements (FCT) in the course of the class.</summary>
        Public Function DaNomeEmpresaFCT(idTurma As Integer, idAluno As Integer) As String
            ' Same class set as the PAP lookups: the course's classes plus this one.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0)
            turmas.Add(idTurma)
            ' DISTINCT and the sort give each company once, alphabetically, joined with ", ". No
            ' placement gives "".
            Return String.Join(", ", PQ("SELECT DISTINCT e.nome FROM matriculaalunofct f JOIN alunofctestagio s ON s.fk_matriculaalunofct = f.pk_matriculaalunofct " &
                                       "JOIN empresa e ON e.pk_empresa = s.fk_empresa WHERE f.fk_aluno = @a AND f.fk_turma = ANY(@t) ORDER BY 1", "a", idAluno, "t", PArr(turmas)) _
                                     .Rows.Cast(Of DataRow)().Select(Function(r) RS(r, "nome")))
        End Function

        ''' <summary>The title of the student's final project (PAP) in the course of the class.</summary>
        Public Function DaNomeProjectoPAP(idTurma As Integer, idAluno As Integer) As String
            ' Searches the course's classes plus this one, so a project entered under another year
            ' of the course is found.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, 0)
            turmas.Add(idTurma)
            ' The newest PAP record by key supplies the title.
            Return PStr("SELECT projecto FROM matriculaalunopap WHERE fk_aluno = @a AND fk_turma = ANY(@t) ORDER BY pk_matriculaalunopap DESC LIMIT 1", "a", idAluno, "t", PArr(turmas))
        End Function

    End Class

    ''' <summary>Work placements (FCT).</summary>
    Partial Public Class FCTService

        ''' <summary>
        ''' Unlike the PAP lookups, the school key is passed when listing the course's classes. The
        ''' latest classification date across them is returned as dd-MM-yyyy, or "" when none.
        ''' </summary>
        Public Function DaDataClassificacaoFinalFCT(idEscola As Integer, idAluno As Integer, idTurma As Integer) As String
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola)
            turmas.Add(idTurma)
            Dim o = PS("SELECT max(dataclassificacao) FROM matriculaalunofct WHERE fk_aluno = @a AND fk_turma = ANY(@t)", "a", idAluno, "t", PArr(turmas))
            Return If(o Is Nothing, "", CDate(o).ToString("dd-MM-yyyy"))
        End Function

        ''' <summary>The work placement days of a class between two dates (table fctdia).</summary>
        Public Function GetDiasFCT(idTurma As Integer, dataInicio As Date, dataFim As Date) As List(Of Date)
            ' .Date removes any time part so that BETWEEN takes whole days at both ends, both
            ' inclusive.
            Return PQ("SELECT data FROM fctdia WHERE fk_turma = @t AND data BETWEEN @i AND @f ORDER BY data", "t", idTurma, "i", dataInicio.Date, "f", dataFim.Date) _
                .Rows.Cast(Of DataRow)().Select(Function(r) CDate(r(0))).ToList()
        End Function

        ''' <summary>The work placement days of a class in a month.</summary>
        Public Function GetDiasFCTMesAno(idTurma As Integer, ano As Integer, mes As Integer) As List(Of Date)
            ' DISTINCT returns each day once even if several rows store the same date for the
            ' class.
            Return PQ("SELECT DISTINCT data FROM fctdia WHERE fk_turma = @t AND extract(year FROM data) = @a AND extract(month FROM data) = @m ORDER BY data",
                      "t", idTurma, "a", ano, "m", mes).Rows.Cast(Of DataRow)().Select(Function(r) CDate(r(0))).ToList()
        End Function

        ''' <summary>
        ''' The LEFT JOIN keeps placements whose company row is missing; their name comes back as
        ''' "". Rows follow placement start date, then key, so a student's placements come in time
        ''' order.
        ''' </summary>
        Public Function GetEstagiosAlunosFCT(idsMatriculaFCT As List(Of Integer)) As List(Of DTOAlunosFCTEstagio)
            Return PQ("SELECT s.pk_alunofctestagio, s.fk_matriculaalunofct, s.fk_empresa, coalesce(e.nome, '') AS nome FROM alunofctestagio s LEFT JOIN empresa e ON e.pk_empresa = s.fk_empresa " &
                      "WHERE s.fk_matriculaalunofct = ANY(@m) ORDER BY s.datainicio, s.pk_alunofctestagio", "m", PArr(idsMatriculaFCT)).Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosFCTEstagio With {
                          ._PKMatriculaAlunoFCTEstagio = RI(r, "pk_alunofctestagio"), ._FKMatriculaAlunoFCT = RI(r, "fk_matriculaalunofct"),
                          ._FKEmpresa = RI(r, "fk_empresa"), ._NomeEmpresa = RS(r, "nome")}).ToList()
        End Function

        ''' <summary>The students of the work placement enrolments given.</summary>
        Public Function GetIDAlunosFCTEstagio(idsMatriculaFCT As List(Of Integer)) As List(Of Integer)
            ' Returns each student once and skips placement enrolments without a student, so the
            ' result can be shorter than the input.
            Return PInts("SELECT DISTINCT fk_aluno FROM matriculaalunofct WHERE pk_matriculaalunofct = ANY(@m) AND fk_aluno IS NOT NULL", "m", PArr(idsMatriculaFCT))
        End Function

        ''' <summary>True when the work placement of the class is organised in UFCD modules.</summary>
        Public Function CheckFCTComUFCDs(idTurma As Integer) As Boolean
            ' The work placement subject is recognised by internal code '2', the same test
            ' DaListaDisciplinasPautaTurma uses to exclude it. One of its modules in the class
            ' flagged ufcd is enough.
            Return PInt("SELECT count(*) FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                        "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "WHERE oc.fk_turma = @t AND d.codigointerno = '2' AND mo.ufcd", "t", idTurma) > 0
        End Function

    End Class

    ''' <summary>Companies and juries of the final projects.</summary>
    Partial Public Class EmpresaService

        ''' <summary>
        ''' Lists the jury members of one PAP record in key order, with each member's grade kept as
        ''' text.
        ''' </summary>
        Public Function DaListaJurisPAP(idMatriculaAlunoPAP As Integer) As List(Of DTOJuriPAP)
            Return PQ("SELECT nomejuri, nota FROM juripap WHERE fk_matriculaalunopap = @p ORDER BY pk_juripap", "p", idMatriculaAlunoPAP).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New DTOJuriPAP With {.NomeJuri = RS(r, "nomejuri"), .Nota_Juri = RS(r, "nota")}).ToList()
        End Function

        ''' <summary>The minutes (acta) of the jury of a final project.</summary>
        Public Function DaActaJuriPAP(idMatriculaAlunoPAP As Integer) As String
            ' Reads the minutes text stored on the PAP record itself.
            Return PStr("SELECT acta FROM matriculaalunopap WHERE pk_matriculaalunopap = @p", "p", idMatriculaAlunoPAP)
        End Function

    End Class

    ''' <summary>Curricular modules.</summary>
    Partial Public Class ModuloService

        ''' <summary>The code shown for a module: for a UFCD module its own code, otherwise its number within the subject.</summary>
        Public Function CheckCodigoModuloUFCD(idModuloCurricular As Integer, codigo As Object) As String
            ' Reads the module's UFCD flag, number and own code to decide which code to show.
            Dim dt = PQ("SELECT ufcd, numero, codigo FROM modulocurricular WHERE pk_modulocurricular = @m", "m", idModuloCurricular)
            ' The code given by the caller is the fallback for every branch; Nothing or DBNull
            ' become "".
            Dim cod = If(codigo Is Nothing OrElse IsDBNull(codigo), "", CStr(codigo))
            ' An unknown module shows the caller's code unchanged.
            If dt.Rows.Count = 0 Then Return cod
            ' For a UFCD module, its own stored code wins when not empty; otherwise the caller's
            ' code is used.
            If RB(dt.Rows(0), "ufcd") Then Return If(RS(dt.Rows(0), "codigo") <> "", RS(dt.Rows(0), "codigo"), cod)
            ' For other modules a positive number is shown instead. Number 3 gives "3", and 0
            ' falls back to the caller's code.
            Return If(RI(dt.Rows(0), "numero") > 0, CStr(RI(dt.Rows(0), "numero")), cod)
        End Function

        ''' <summary>
        ''' The modules of the subjects ("id#..." keys) of the classes given, as
        ''' "subject#module#code#class" keys; soComNotas keeps only modules with a grade.
        ''' </summary>
        Public Function GetListaModulosDisciplinasTurmas(disciplinas As List(Of String), turmas As List(Of Integer), ordemNatural As Boolean, soComNotas As Boolean) As List(Of String)
            ' Only the part before the first '#' of each item is used, so the "id#name" labels of
            ' DaListaDisciplinasPautaTurma can be passed in directly. Non-numeric prefixes are
            ' dropped, and a null list gives no subjects.
            Dim ids = If(disciplinas, New List(Of String)).Select(Function(x) x.Split("#"c)(0)).Where(Function(x) IsNumeric(x)).Select(Function(x) CInt(x)).ToList()
            ' The ORDER BY numbers refer to select columns: 1 is the subject, 3 the code, 5 the
            ' number and 6 the distribution order. Because the class is part of the DISTINCT row,
            ' a module offered in two classes appears once per class. With soComNotas a module
            ' needs at least one non-empty grade.
            Return PQ("SELECT DISTINCT mc.fk_disciplina, mo.pk_modulocurricular, coalesce(mo.codigo, '') AS codigo, oc.fk_turma, coalesce(mo.numero, 0) AS numero, coalesce(dm.ordem, 0) AS ordem " &
                      "FROM distribuicaomodulo dm JOIN modulocurricular mo ON mo.pk_modulocurricular = dm.fk_modulocurricular " &
                      "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                      "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE oc.fk_turma = ANY(@t) AND mc.fk_disciplina = ANY(@d) " &
                      "AND (NOT @n OR EXISTS (SELECT 1 FROM linhamatriculamodulo lmm WHERE lmm.fk_distribuicaomodulo = dm.pk_distribuicaomodulo AND coalesce(lmm.nota, '') <> '')) " &
                      If(ordemNatural, "ORDER BY 1, 5, 3", "ORDER BY 1, 6, 5"), "t", PArr(turmas), "d", PArr(ids), "n", soComNotas) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RI(r, "fk_disciplina") & "#" & RI(r, "pk_modulocurricular") & "#" & RS(r, "codigo") & "#" & RI(r, "fk_turma")).ToList()
        End Function

    End Class

    ''' <summary>Make-up exam seasons.</summary>
    Partial Public Class ProvasRecuperacaoService

        ''' <summary>
        ''' Seasons of the school or with no school both qualify. A season with activa true sorts
        ''' ahead of false ones, then the newest key wins.
        ''' </summary>
        Public Function DaEpocaRecuperacaoActiva(idEscola As Integer, anoLectivo As Integer) As DTOEpocasRecuperacao
            Dim dt = PQ("SELECT pk_epocarecuperacao, designacao FROM epocarecuperacao WHERE (fk_escola = @e OR fk_escola IS NULL) AND anolectivo = @a " &
                        "ORDER BY activa DESC, pk_epocarecuperacao DESC LIMIT 1", "e", idEscola, "a", anoLectivo)
            ' No season gives a DTO with an empty name and the key left at its default, not
            ' Nothing.
            If dt.Rows.Count = 0 Then Return New DTOEpocasRecuperacao With {.Nome_Epoca = ""}
            Return New DTOEpocasRecuperacao With {.PK_EpocaRecuperacao = RI(dt.Rows(0), "pk_epocarecuperacao"), .Nome_Epoca = RS(dt.Rows(0), "designacao")}
        End Function

        ''' <summary>
        ''' The shared FROM clause of the exam queries. Callers prepend their SELECT list and append
        ''' a WHERE. The LEFT JOIN keeps exams whose student identity row is missing.
        ''' </summary>
        Private Const SqlProvas As String =
            "FROM provarecuperacao p JOIN linhamatriculamodulo lmm ON lmm.pk_linhamatriculamodulo = p.fk_linhamatriculamodulo " &
            "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula " &
            "JOIN matricula m ON m.pk_matricula = lm.fk_matricula LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
            "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
            "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina "

        ''' <summary>The subjects with make-up exams in the season, grouped by name.</summary>
        Public Function DaListaDisciplinasProvasRecuperacaoWeb(idEpoca As Integer) As List(Of DTODisciplinaEpocaRecuperacao)
            ' Subjects are collected by display name, so subjects with different keys but the same
            ' name become one entry.
            Dim res As New List(Of DTODisciplinaEpocaRecuperacao)
            ' Sorting by name, then key, makes same-named subjects adjacent and keeps both the
            ' groups and the keys in each group in ascending order.
            For Each r As DataRow In PQ("SELECT DISTINCT d.pk_disciplina, coalesce(d.nomeextenso, '') AS nome " & SqlProvas & "WHERE p.fk_epocarecuperacao = @e ORDER BY 2, 1", "e", idEpoca).Rows
                Dim nome = RS(r, "nome")
                ' A linear search of the groups built so far. Two rows for one name, keys 4 and 9,
                ' end up in one DTO holding [4, 9].
                Dim dto = res.FirstOrDefault(Function(x) x._NomeDisciplina = nome)
                If dto Is Nothing Then
                    dto = New DTODisciplinaEpocaRecuperacao With {._NomeDisciplina = nome}
                    res.Add(dto)
                End If
                dto._LPKsDisciplina.Add(RI(r, "pk_disciplina"))
            Next
            Return res
        End Function

        ''' <summary>
        ''' Module key 0 takes every module of the subject. With soPositivas only numeric grades of
        ''' at least 9.5 pass, with either decimal mark: "9,5" passes, "9.4" and text grades do not.
        ''' Each row asks a new TurmaService for its class name.
        ''' </summary>
        Private Function AlunosProva(idEpoca As Integer, idDisciplina As Integer, idModulo As Integer, soPositivas As Boolean) As List(Of DTOAlunosProvaRecuperacao)
            Return PQ("SELECT m.fk_aluno, m.fk_turma, lmm.pk_linhamatriculamodulo, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome, p.nota, p.data " & SqlProvas &
                      "WHERE p.fk_epocarecuperacao = @e AND d.pk_disciplina = @d AND (@m = 0 OR dm.fk_modulocurricular = @m) " &
                      "AND (NOT @p OR (p.nota ~ '^[0-9]+([.,][0-9]+)?$' AND replace(p.nota, ',', '.')::numeric >= 9.5)) ORDER BY i.nome",
                      "e", idEpoca, "d", idDisciplina, "m", idModulo, "p", soPositivas).Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosProvaRecuperacao With {
                          .FK_Aluno = RI(r, "fk_aluno"), .FK_Turma = RI(r, "fk_turma"), .FK_LinhaMatriculaModulo = RI(r, "pk_linhamatriculamodulo"),
                          .Processo = RI(r, "numeroprocesso"), .Nome = RS(r, "nome"), .Nota = RS(r, "nota"), .Data = RDN(r, "data"),
                          .Turma = New TurmaService().DaNomeDaTurma(RI(r, "fk_turma"), False)}).ToList()
        End Function

        ''' <summary>
        ''' Pass-through to AlunosProva, with the positive-only filter left to the caller.
        ''' </summary>
        Public Function DaListaAlunosProvaRecuperacaoWeb_P003(idEpoca As Integer, idDisciplina As Integer, idModulo As Integer, soPositivas As Boolean) As List(Of DTOAlunosProvaRecuperacao)
            Return AlunosProva(idEpoca, idDisciplina, idModulo, soPositivas)
        End Function

        ''' <summary>
        ''' Always lists every student of the exam, positive or not.
        ''' </summary>
        Public Function DaListaAlunosProvaRecuperacaoWeb_P003C(idEpoca As Integer, idDisciplina As Integer, idModulo As Integer) As List(Of DTOAlunosProvaRecuperacao)
            Return AlunosProva(idEpoca, idDisciplina, idModulo, False)
        End Function

    End Class

    ''' <summary>Teachers of the professional courses.</summary>
    Partial Public Class ProfessorService

        ''' <summary>The students a teacher teaches in a subject of a class (in the shift given, when not 0).</summary>
        Public Function DaListaAlunosProfessor(idProfessor As Integer, idTurma As Integer, idDisciplina As Integer, idOfertaTurno As Integer) As List(Of DTOAlunosDaDisciplinaDoProfessor)
            ' DISTINCT by enrolment gives each student once even when enrolled in several shifts
            ' of the subject; rows are ordered by name. Shift 0 takes every shift. Teacher 0 skips
            ' the teacher test; otherwise the teacher must have a summary in that shift offer.
            Return PQ("SELECT DISTINCT m.pk_matricula, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome FROM matricula m " &
                      "JOIN linhamatricula lm ON lm.fk_matricula = m.pk_matricula JOIN ofertaturno ot ON ot.pk_ofertaturno = lm.fk_ofertaturno " &
                      "JOIN (" & SqlDisciplinasOferta & ") x ON x.pk_ofertacurricular = ot.fk_ofertacurricular LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                      "WHERE m.fk_turma = @t AND x.pk_disciplina = @d AND (@o = 0 OR ot.pk_ofertaturno = @o) " &
                      "AND (@p = 0 OR EXISTS (SELECT 1 FROM professorsumario ps WHERE ps.fk_professor = @p AND ps.fk_ofertaturno = ot.pk_ofertaturno)) ORDER BY 3",
                      "t", idTurma, "d", idDisciplina, "o", idOfertaTurno, "p", idProfessor).Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosDaDisciplinaDoProfessor With {
                          .IDMatricula = RI(r, "pk_matricula"), .Processo = RI(r, "numeroprocesso"), .Nome = RS(r, "nome")}).ToList()
        End Function

        ''' <summary>The teachers with lessons in the school year: IDProfessor, Nome, NomeReduzido (soExternos: only teachers from outside the school).</summary>
        Public Function DaListaProfessoresAnoLectivo(anoLectivo As Integer, idEscola As Integer, soExternos As Boolean) As DataTable
            ' Teachers are found through their lesson summaries in the year's classes, not through
            ' assignments, so a teacher with no summary is absent. Classes without a school also
            ' count. With soExternos, a teacher whose externo flag is null is treated as not
            ' external.
            Return PQ("SELECT DISTINCT p.pk_professor AS ""IDProfessor"", p.nome AS ""Nome"", p.nomereduzido AS ""NomeReduzido"" FROM professorsumario ps JOIN turma t ON t.pk_turma = ps.fk_turma " &
                      "JOIN professor p ON p.pk_professor = ps.fk_professor WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) AND (NOT @x OR coalesce(p.externo, false)) ORDER BY 2",
                      "a", anoLectivo, "e", idEscola, "x", soExternos)
        End Function

        ''' <summary>The classes of a course director in the school year: table with IDTurma, NomeTurma, NomeCurso.</summary>
        Public Function DaListaTurmasDirectorCurso(idProfessor As Integer, anoLectivo As Integer, todosAnos As Boolean, anoCurricular123 As Boolean) As DataSet
            ' The single "Turmas" table is wrapped in a DataSet for callers that expect one.
            Dim ds As New DataSet
            Dim dt = NovaTabela("Turmas", "IDTurma:Int32", "NomeTurma", "NomeCurso")
            ' One instance of each service is reused for every row.
            Dim ts As New TurmaService, cs As New CursoService
            For Each id In PInts("SELECT pk_turma FROM turma WHERE fk_professordirectorcurso = @p AND (@todos OR anolectivo = @a) ORDER BY anolectivo, designacao",
                                 "p", idProfessor, "todos", todosAnos, "a", anoLectivo)
                ' anoCurricular123 is passed through to the class naming only.
                dt.Rows.Add(id, ts.DaNomeDaTurma(id, anoCurricular123), cs.DaNomeCursoPelaTurma(id))
            Next
            ' The table is added after filling, so the DataSet holds it complete.
            ds.Tables.Add(dt)
            Return ds
        End Function

    End Class

    Partial Public Class ProfessorWebServise

        ''' <summary>The subjects in which the teacher marks make-up exams in the school year.</summary>
        Public Function DaListaDisciplinasExamesEpocaRecuperacaoDoProfessor(idProfessor As Integer, anoLectivo As Integer, idEscola As Integer) As List(Of Integer)
            ' A subject counts when the teacher is named on a make-up exam of a season in the
            ' year, for the school or for no school. Each subject is listed once.
            Return PInts("SELECT DISTINCT mc.fk_disciplina FROM provarecuperacao p JOIN epocarecuperacao e ON e.pk_epocarecuperacao = p.fk_epocarecuperacao " &
                         "JOIN linhamatriculamodulo lmm ON lmm.pk_linhamatriculamodulo = p.fk_linhamatriculamodulo JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo " &
                         "JOIN ofertacurricular oc ON oc.pk_ofertacurricular = dm.fk_ofertacurricular JOIN distribuicaocurricular dc ON dc.pk_distribuicaocurricular = oc.fk_distribuicaocurricular " &
                         "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = dc.fk_matrizcurricular WHERE p.fk_professor = @p AND e.anolectivo = @a AND (e.fk_escola = @e OR e.fk_escola IS NULL)",
                         "p", idProfessor, "a", anoLectivo, "e", idEscola)
        End Function

        ''' <summary>True when the class has lessons on a Saturday in the month.</summary>
        Public Function checkSumariosAoSabado(idTurma As Integer, ano As Integer, mes As Integer) As Boolean
            ' ISO day of week 6 is Saturday; one summary on such a day in the month is enough.
            Return PInt("SELECT count(*) FROM professorsumario WHERE fk_turma = @t AND extract(year FROM datasumario) = @a AND extract(month FROM datasumario) = @m AND extract(isodow FROM datasumario) = 6",
                        "t", idTurma, "a", ano, "m", mes) > 0
        End Function

    End Class

    ''' <summary>Students (identity data) as the professional reports print them.</summary>
    Partial Public Class AlunoService

        ''' <summary>The classes of a student in a school year: "curricular year#class name#class key".</summary>
        Public Function DaAnoTurmaAluno(idAluno As Integer, anoLectivo As Integer) As List(Of String)
            ' Newest enrolment first, so a student who changed class in the year gets the current
            ' class at index 0. Missing curricular year or name becomes "".
            Return PQ("SELECT t.pk_turma, coalesce(a.descricao, '') AS ano, coalesce(t.designacao, '') AS designacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                      "LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano WHERE m.fk_aluno = @a AND t.anolectivo = @y ORDER BY m.pk_matricula DESC", "a", idAluno, "y", anoLectivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) RS(r, "ano") & "#" & RS(r, "designacao") & "#" & RI(r, "pk_turma")).ToList()
        End Function

        ''' <summary>The student's residence (address, postal code, parish and county of residence), birthplace (parish, county, district or country of birth, with its text) and nationality.</summary>
        Public Function Get_DadosMoradaNaturalidade(idAluno As Integer) As InovarServices.DALDTOs.DTOMoradaNaturalidadeAluno
            ' County and district of a parish come from the first 4 and first 2 characters of its
            ' code. The same joins run separately for the birth parish and the residence parish.
            ' Every join is LEFT, so missing references just leave fields empty.
            Dim dt = PQ("SELECT i.residencia, cp.cp4, cp.cp3, cp.localidade, f.freguesia, c.concelho, fr.freguesia AS freguesiaresidencia, cr.concelho AS concelhoresidencia, " &
                        "dn.distrito, n.descricao AS nacionalidade, np.pais FROM identaluno i LEFT JOIN nacionalidade np ON np.pk_nacionalidade = i.id_naturalidadepais " &
                        "LEFT JOIN codigopostal cp ON cp.pk_codigopostal = i.id_codigo_postal LEFT JOIN freguesias_misi f ON f.pk_freguesias_misi = i.id_naturalidade " &
                        "LEFT JOIN concelhos_misi c ON c.codigo = substr(f.codigo, 1, 4) LEFT JOIN distritos_misi dn ON dn.codigo = substr(f.codigo, 1, 2) LEFT JOIN freguesias_misi fr ON fr.pk_freguesias_misi = i.id_freguesia_residencia " &
                        "LEFT JOIN concelhos_misi cr ON cr.codigo = substr(fr.codigo, 1, 4) LEFT JOIN nacionalidade n ON n.pk_nacionalidade = i.id_nacionalidade WHERE i.pk_identaluno = @a", "a", idAluno)
            Dim dto As New InovarServices.DALDTOs.DTOMoradaNaturalidadeAluno
            ' An unknown student gives a DTO with nothing filled, including the nested
            ' Naturalidade and Residencia objects.
            If dt.Rows.Count = 0 Then Return dto
            Dim r = dt.Rows(0)
            dto.Morada = RS(r, "residencia")
            ' The postal code is rebuilt as "cp4-cp3", and is "" when the first part is missing,
            ' so a lone hyphen never appears.
            dto.CodigoPostal = If(RS(r, "cp4") <> "", RS(r, "cp4") & "-" & RS(r, "cp3"), "")
            dto.Localidade = RS(r, "localidade")
            dto.Freguesia = RS(r, "freguesiaresidencia")
            dto.Concelho = RS(r, "concelhoresidencia")
            ' Counted as born abroad when there is no birth parish but a birth country is
            ' recorded.
            Dim estrangeiro = RS(r, "freguesia") = "" AndAlso RS(r, "pais") <> ""
            ' Born abroad: the country is both the country and the text. With a birth parish: the
            ' country is "Portugal" and the text is "parish, county", or just the parish when no
            ' county matched. With neither, both are whatever country value exists, usually "".
            dto.Naturalidade = New InovarServices.DALDTOs.DTONaturalidadeAluno With {.Freguesia = RS(r, "freguesia"), .Concelho = RS(r, "concelho"), .Distrito = RS(r, "distrito"),
                .Estrangeiro = estrangeiro, .NaturalidadePais = If(estrangeiro OrElse RS(r, "freguesia") = "", RS(r, "pais"), "Portugal"),
                .Texto = If(estrangeiro, RS(r, "pais"), If(RS(r, "concelho") <> "", RS(r, "freguesia") & ", " & RS(r, "concelho"), RS(r, "freguesia")))}
            dto.Nacionalidade = RS(r, "nacionalidade")
            ' Residencia repeats the flat residence fields just set, so both shapes carry the same
            ' values.
            dto.Residencia = New InovarServices.DALDTOs.DTOResidenciaAluno With {.Morada = dto.Morada, .CodigoPostal = dto.CodigoPostal, .Localidade = dto.Localidade,
                                                                                .Freguesia = dto.Freguesia, .Concelho = dto.Concelho}
            Return dto
        End Function

        ''' <summary>"parish, municipality" of birth, or the country of a student born abroad.</summary>
        Public Shared Function GetTextoFreguesiaConcelho_OU_Pais_ParaReports(aluno As Object) As String
            ' No student object gives "".
            If aluno Is Nothing Then Return ""
            Dim id As Integer = 0
            Try
                ' The key is read late-bound by name, so any object with a Pk_IdentAluno property
                ' works, whatever its type.
                id = CInt(CallByName(aluno, "Pk_IdentAluno", CallType.Get))
            Catch ex As MissingMemberException
                ' An object without that property gives "" instead of an exception.
                Return ""
            End Try
            ' Runs the full address and birthplace query only to read the birthplace text.
            Dim d = New AlunoService().Get_DadosMoradaNaturalidade(id)
            Return d.Naturalidade.Texto
        End Function

    End Class

    ''' <summary>European Social Fund (FSE) data.</summary>
    Partial Public Class FSEService

        ''' <summary>The nationalities: (key, nationality, country).</summary>
        Public Function GetNacionalidades() As List(Of Tuple(Of Integer, String, String))
            ' The country falls back to the nationality text when null. Rows are then grouped by
            ' upper-cased country and only the first of each group is kept, so each country
            ' appears once, in the query's country order. Which row survives among equal countries
            ' is the one the query returns first.
            Return PQ("SELECT pk_nacionalidade, coalesce(descricao, '') AS descricao, coalesce(pais, descricao, '') AS pais FROM nacionalidade ORDER BY 3").Rows.Cast(Of DataRow)() _
                .Select(Function(r) Tuple.Create(RI(r, "pk_nacionalidade"), RS(r, "descricao"), RS(r, "pais"))).GroupBy(Function(t) t.Item3.ToUpperInvariant()).Select(Function(g) g.First()).ToList()
        End Function

        ''' <summary>The lessons that class and course directors sum up as their cargo in a period (tiposumario 'DT' or 'DC').</summary>
        Public Shared Function GetSumariosANLecCargosFSE(dataDe As Date, dataAte As Date, anoLectivo As Integer) As IEnumerable(Of DTOSumarioDTurmaDCurso)
            ' BETWEEN includes both dates. Cargo and TipoSumario are both filled from tiposumario,
            ' so they always hold the same 'DT' or 'DC'.
            Return PQ("SELECT ps.fk_professor, ps.fk_turma, ps.datasumario, ps.numerotempos, ps.tiposumario FROM professorsumario ps JOIN turma t ON t.pk_turma = ps.fk_turma " &
                      "WHERE ps.tiposumario IN ('DT', 'DC') AND ps.datasumario BETWEEN @d AND @a AND t.anolectivo = @y",
                      "d", dataDe, "a", dataAte, "y", anoLectivo).Rows.Cast(Of DataRow)().Select(Function(r) New DTOSumarioDTurmaDCurso With {
                          .FK_Professor = RI(r, "fk_professor"), .FK_Turma = RI(r, "fk_turma"), .Data = CDate(r("datasumario")),
                          .Tempos = RI(r, "numerotempos"), .Cargo = RS(r, "tiposumario"), .TipoSumario = RS(r, "tiposumario")}).ToList()
        End Function

    End Class

    ''' <summary>Documents kept with minutes and summaries.</summary>
    Partial Public Class ImagensService

        ''' <summary>The documents attached to a set of minutes (table documentoacta).</summary>
        Public Function DaListaDocumentosAtas(idActa As Integer, soDescricao As Boolean) As List(Of DTODocumentosSumario)
            ' Documents come in key order, and only their descriptions are read into the DTOs.
            Return PQ("SELECT descricao FROM documentoacta WHERE fk_acta = @a ORDER BY pk_documentoacta", "a", idActa).Rows.Cast(Of DataRow)() _
                .Select(Function(r) New DTODocumentosSumario With {.Descricao_Documento = RS(r, "descricao")}).ToList()
        End Function

    End Class

    Partial Public Class AnoLectivoService

        ''' <summary>The attendance (%) below which the grades of a student are blocked in the school year.</summary>
        Public Function GetValorMinimoAssiduidadeParaBloquearNotas(anoLectivo As Integer) As Integer
            ' Several rows for one year resolve to the one with the highest key.
            Return PInt("SELECT valorminimoassiduidadeparanotas FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo DESC LIMIT 1", "a", anoLectivo)
        End Function

    End Class

End Namespace
