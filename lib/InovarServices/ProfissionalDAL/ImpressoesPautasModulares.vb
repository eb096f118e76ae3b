Imports InovarProfissionalDAL.DALDTOs

Namespace InovarProfissionalDAL.DAL

    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The columns of a class's periodic grade sheet. With porColuna (P014's sheet), one entry per column
        ''' as the course sheets have them ("PKDisciplina#Sigla#PKModulo#CodigoModulo#hours", and a
        ''' "#0#Flts#Flts#" absences column per subject when comFaltas); the 6th, 8th, 9th and 10th arguments
        ''' are then comFaltas, incluirEquivalencias, modulosSemNotas and incluirFCT. Otherwise (P052's
        ''' modular sheet) two entries per column ("PKDisciplina#Sigla#PKModulo#CodigoModulo#" and the same
        ''' with the module's hours): for each subject of the list ("pk#sigla#component"), its modules (only
        ''' those graded between the dates when soComNotas) and, when incluirDisciplina, the subject's final
        ''' grade (module 0, "CF"). The list given is cleared first.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas(disciplinas As List(Of String), lista As List(Of String), idTurma As Integer, dataInicio As Date, dataFim As Date, soComNotas As Boolean,
                                                                  ordemNatural As Boolean, incluirDisciplina As Boolean, modulosFinaisNaoAvaliados As Boolean, incluirFCT As Boolean, porColuna As Boolean) As List(Of String)
            ' With porColuna the columns come entirely from ColunasPauta, which gets the single
            ' class as a one-element array; the modular code below is then skipped.
            If porColuna Then
                Dim colunas = ColunasPauta(disciplinas, {idTurma}, dataInicio, dataFim, If(soComNotas, {"Flts"}, Nothing), ordemNatural, incluirDisciplina,
                                           modulosFinaisNaoAvaliados, incluirFCT, False)
                ' Without a list the computed columns come back as a new list; with one, the
                ' caller's list is emptied and refilled, so the caller's reference holds the
                ' result and that same object is returned.
                If lista Is Nothing Then Return colunas
                lista.Clear()
                lista.AddRange(colunas)
                Return lista
            End If
            ' Each column becomes a pair of entries, the first without hours and the second with
            ' them. ImprimirPautaAvaliacaoPeriodicaModular keeps only the even-indexed entries, so
            ' it sees each column once.
            Dim res As New List(Of String)
            ' The grades of the whole class are loaded once, with 0 in place of a student, and
            ' then filtered in memory for each subject.
            Dim notas = NotasModulos({idTurma}, 0, ordemNatural)
            ' A Nothing subject list is treated as empty and gives an empty result.
            For Each d In If(disciplinas, New List(Of String))
                ' Only the first two fields of a subject entry, the id and the abbreviation, are
                ' used here, and a missing abbreviation becomes "". Val on a non-numeric first
                ' field gives 0, so "abc#X" yields subject id 0.
                Dim p = d.Split("#"c)
                Dim idD = CInt(Val(p(0)))
                Dim sigla = If(p.Length > 1, p(1), "")
                ' Grouping the subject's rows by module id gives one group per module, in the
                ' order each module first appears in the rows NotasModulos returned.
                Dim modulos = notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "pk_disciplina") = idD).GroupBy(Function(r) RI(r, "pk_modulocurricular")).ToList()
                For Each g In modulos
                    Dim m = g.First()
                    ' With soComNotas a module is kept only if at least one of its rows has a
                    ' non-empty grade dated inside the period. A module graded only outside the
                    ' dates, or with no grade date, is dropped.
                    If soComNotas AndAlso Not g.Any(Function(r) RS(r, "nota") <> "" AndAlso NoPeriodo(r, dataInicio, dataFim)) Then Continue For
                    ' An empty module code falls back to the module number, so code "" and number
                    ' 3 give "3".
                    Dim codigo = If(RS(m, "codigo") <> "", RS(m, "codigo"), CStr(RI(m, "numero")))
                    ' Subject 12 "PT" with module 45, code "M1" and 25 hours gives "12#PT#45#M1#"
                    ' and then "12#PT#45#M1#25".
                    res.Add(idD & "#" & sigla & "#" & g.Key & "#" & codigo & "#")
                    res.Add(idD & "#" & sigla & "#" & g.Key & "#" & codigo & "#" & RD(m, "horas"))
                Next
                ' The final-grade column uses module id 0 and code "CF". Its two entries are
                ' identical because it has no hours, which keeps the pairing intact.
                If incluirDisciplina Then
                    res.Add(idD & "#" & sigla & "#0#CF#")
                    res.Add(idD & "#" & sigla & "#0#CF#")
                End If
            Next
            If lista IsNot Nothing Then
                lista.Clear()
                lista.AddRange(res)
                Return lista
            End If
            Return res
        End Function

        ''' <summary>
        ''' Only the date parts are compared and both ends are inclusive, so a grade given on
        ''' dataFim at any time of day counts as inside. A row with no grade date is always outside.
        ''' </summary>
        Private Shared Function NoPeriodo(r As DataRow, dataInicio As Date, dataFim As Date) As Boolean
            Dim d = RDN(r, "datanota")
            If Not d.HasValue Then Return False
            Return d.Value.Date >= dataInicio.Date AndAlso d.Value.Date <= dataFim.Date
        End Function

        ''' <summary>
        ''' The modular periodic grade sheet of a class: NumProcesso (process or order number), Nome
        ''' ("" when hidden), Campo1 (the annotation, when asked), then Campo5 onwards one column per
        ''' column of the list (every other entry): the module's grade (given between the dates when
        ''' notasNoPeriodo), or the subject's final grade for module 0; "" when none.
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaModular(disciplinas As List(Of String), lista As List(Of String), idTurma As Integer, periodo As Integer, dataInicio As Date, dataFim As Date,
                                                               ordemNatural As Boolean, idEscola As Integer, alfabetica As Boolean, porProcesso As Boolean, tiposFalta As List(Of Integer),
                                                               mostraAverbamento As Boolean, modulosFinaisNaoAvaliados As Boolean, escondeNome As Boolean, notasNoPeriodo As Boolean) As DataTable
            ' Only the even-indexed entries are kept, one per column as the pairs are built above.
            ' A Nothing list gives a table with just the fixed columns.
            Dim colunas = If(lista, New List(Of String)).Where(Function(x, i) i Mod 2 = 0).ToList()
            Dim cols As New List(Of String) From {"NumProcesso:Int32", "Nome"}
            If mostraAverbamento Then cols.Add("Campo1")
            ' Numbering starts at Campo5 whether or not Campo1 exists, so three columns give
            ' Campo5, Campo6 and Campo7.
            For n = 1 To colunas.Count : cols.Add("Campo" & (n + 4)) : Next
            Dim dt = NovaTabela("PautaModular", cols.ToArray())
            ' The class's grades are loaded once and split per student inside the loop.
            Dim notas = NotasModulos({idTurma}, 0, ordemNatural)
            ' One instance is created outside the loop and reused for each student's annotation.
            Dim um As New InovarServices.Profissional.UtilsMatriculaService
            For Each a As DataRow In AlunosOrdenados(idTurma, alfabetica, porProcesso).Rows
                Dim idA = RI(a, "fk_aluno")
                ' All of the student's grade rows are gathered once, then scanned for each column.
                Dim doAluno = notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "fk_aluno") = idA).ToList()
                Dim row = dt.NewRow()
                row("NumProcesso") = NumeroDoAluno(a, porProcesso)
                row("Nome") = If(escondeNome, "", RS(a, "nome"))
                If mostraAverbamento Then row("Campo1") = um.Get_Sigla_TextoAverbamentoAluno(RI(a, "pk_matricula")).Item1
                For n = 1 To colunas.Count
                    ' Field 0 of an entry is the subject id and field 2 the module id. An entry
                    ' with fewer than three fields is read as module 0, which is the final grade.
                    Dim p = colunas(n - 1).Split("#"c)
                    Dim idD = CInt(Val(p(0))), idM = If(p.Length > 2, CInt(Val(p(2))), 0)
                    Dim valor = ""
                    ' An entry whose subject id parses to 0 or less leaves the cell "".
                    If idD > 0 Then
                        If idM = 0 Then
                            ' The final grade is taken from all of the student's rows for the
                            ' subject, and the period filter is not applied to it.
                            valor = NotaFinalDisciplina(doAluno.Where(Function(r) RI(r, "pk_disciplina") = idD))
                        Else
                            ' If several rows share the same subject and module, only the first is
                            ' used.
                            Dim m = doAluno.FirstOrDefault(Function(r) RI(r, "pk_disciplina") = idD AndAlso RI(r, "pk_modulocurricular") = idM)
                            ' With notasNoPeriodo off any grade is shown. With it on, a grade with
                            ' no date, or one dated outside the period, leaves the cell "".
                            If m IsNot Nothing AndAlso (Not notasNoPeriodo OrElse NoPeriodo(m, dataInicio, dataFim)) Then valor = RS(m, "nota")
                        End If
                    End If
                    row("Campo" & (n + 4)) = valor
                Next
                dt.Rows.Add(row)
            Next
            Return dt
        End Function

    End Class

    Partial Public Class ImpressoesServiceNew

        ''' <summary>
        ''' The student's record over the course with curricular year and hours: Disciplina, Modulo,
        ''' Horas, Classificacao, Data, Ano (curricular year), AnoLectivo; one row per module.
        ''' </summary>
        Public Function ImprimirMapa078c(idAluno As Integer, idTurma As Integer, idEscola As Integer, ordemNatural As Boolean, anoCurricular123 As Boolean, codigoMISI As String) As DataTable
            Dim dt = NovaTabela("Mapa078c", "Disciplina", "Modulo", "Horas:Double", "Classificacao", "Data", "Ano", "AnoLectivo")
            ' Non-positive class ids are discarded and the given class is added if absent, so its
            ' grades are always read even when DaLista3TurmasCurso leaves it out.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola).Where(Function(t) t > 0).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            ' The student's id is passed where the class sheets pass 0, and the rows come from
            ' every class collected above.
            For Each r As DataRow In NotasModulos(turmas, idAluno, ordemNatural).Rows
                Dim d = RDN(r, "datanota")
                ' Code and designation are joined with " - " and spaces and dashes are trimmed
                ' from both ends, so an empty code gives just the designation. Ano reads "N.º Ano"
                ' only for a positive order, otherwise "".
                dt.Rows.Add(RS(r, "nomeextenso"), (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), RD(r, "horas"), RS(r, "nota"), If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""),
                            If(RI(r, "anoordem") > 0, RI(r, "anoordem") & ".º Ano", ""), FCTService.AnoLectivoTexto(RI(r, "anolectivo")))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' The grades of one module of a subject of a class: Numero, Nome, Modulo, Nota, DataNota
        ''' (dd-MM-yyyy, "" when not graded), of the grades given between the dates.
        ''' </summary>
        Public Function Imprimir_P118(idTurma As Integer, idDisciplina As Integer, idModulo As Integer, codigoNomeModulo As String, idEscola As Integer, inicio As Date, fim As Date,
                                      porProcesso As Boolean, alfabetica As Boolean, idComponenteFormacao As Integer) As DataTable
            Dim dt = NovaTabela("P118", "Numero:Int32", "Nome", "Modulo", "Nota", "DataNota")
            ' Natural order is always requested here, and the rows are narrowed to the one subject
            ' and module before the student loop.
            Dim notas = NotasModulos({idTurma}, 0, True).Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "pk_disciplina") = idDisciplina AndAlso RI(r, "pk_modulocurricular") = idModulo).ToList()
            For Each a As DataRow In AlunosOrdenados(idTurma, alfabetica, porProcesso).Rows
                Dim idA = RI(a, "fk_aluno")
                ' Students with no row for this module are left out of the sheet entirely.
                Dim n = notas.FirstOrDefault(Function(r) RI(r, "fk_aluno") = idA)
                If n Is Nothing Then Continue For
                Dim d = RDN(n, "datanota")
                ' This is the same inclusive, date-only test as NoPeriodo, written inline. A
                ' student whose grade falls outside the period still appears, with an empty Nota
                ' and DataNota.
                Dim dentro = d.HasValue AndAlso d.Value.Date >= inicio.Date AndAlso d.Value.Date <= fim.Date
                dt.Rows.Add(NumeroDoAluno(a, porProcesso), RS(a, "nome"), codigoNomeModulo, If(dentro, RS(n, "nota"), ""), If(dentro, d.Value.ToString("dd-MM-yyyy"), ""))
            Next
            Return dt
        End Function

        ''' <summary>The school's classes of the school year: Curso, Turma, Ano, DirectorTurma, DirectorCurso, NumAlunos.</summary>
        Public Function Imprimir_P120(idEscola As Integer, anoLectivo As Integer, anoCurricular123 As Boolean) As DataTable
            Dim dt = NovaTabela("P120", "Curso", "Turma", "Ano", "DirectorTurma", "DirectorCurso", "NumAlunos:Int32")
            ' The subquery counts enrolments per class, and classes with no school set are
            ' included too. The left joins keep classes that lack a course, year or director, and
            ' coalesce turns those gaps into "".
            For Each r As DataRow In PQ("SELECT t.pk_turma, coalesce(t.designacao, '') AS turma, coalesce(c.designacao, '') AS curso, coalesce(a.descricao, '') AS ano, a.ordem, " &
                                       "coalesce(dt.nome, '') AS dt, coalesce(dc.nome, '') AS dc, (SELECT count(*) FROM matricula m WHERE m.fk_turma = t.pk_turma) AS alunos FROM turma t " &
                                       "LEFT JOIN curso c ON c.pk_curso = t.fk_curso LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano LEFT JOIN professor dt ON dt.pk_professor = t.fk_professordirectorturma " &
                                       "LEFT JOIN professor dc ON dc.pk_professor = t.fk_professordirectorcurso WHERE t.anolectivo = @a AND (t.fk_escola = @e OR t.fk_escola IS NULL) " &
                                       "ORDER BY c.designacao, a.ordem, t.designacao", "a", anoLectivo, "e", idEscola).Rows
                ' With anoCurricular123 and a positive year order, Ano reads "N.º Ano", for
                ' example "2.º Ano"; otherwise it is the year's description.
                dt.Rows.Add(RS(r, "curso"), RS(r, "turma"), If(anoCurricular123 AndAlso RI(r, "ordem") > 0, RI(r, "ordem") & ".º Ano", RS(r, "ano")), RS(r, "dt"), RS(r, "dc"), RI(r, "alunos"))
            Next
            Return dt
        End Function

        ''' <summary>The exams of a course's subjects in the make-up season with their teachers: Disciplina, Modulo, Docente, Data, Hora, Sala, Alunos.</summary>
        Public Function Imprimir_P121(idCurso As Integer, idEpoca As Integer, ordemNatural As Boolean) As DataTable
            Dim dt = NovaTabela("P121", "Disciplina", "Modulo", "Docente", "Data", "Hora", "Sala", "Alunos:Int32")
            ' Alunos counts make-up exam entries of the same season and module for students
            ' enrolled in the course's classes. The EXISTS keeps only calendar entries whose
            ' subject is in the course's curriculum matrix. The ORDER BY tail is one of two fixed
            ' strings chosen by ordemNatural.
            For Each r As DataRow In PQ("SELECT coalesce(d.nomeextenso, '') AS disciplina, coalesce(mo.codigo, '') AS codigo, coalesce(mo.designacao, '') AS designacao, coalesce(p.nome, '') AS docente, c.dataprova, " &
                                       "coalesce(c.horaprova, '') AS hora, coalesce(c.salaprova, '') AS sala, " &
                                       "(SELECT count(*) FROM provarecuperacao pr JOIN linhamatriculamodulo lmm ON lmm.pk_linhamatriculamodulo = pr.fk_linhamatriculamodulo " &
                                       "JOIN distribuicaomodulo dm ON dm.pk_distribuicaomodulo = lmm.fk_distribuicaomodulo JOIN linhamatricula lm ON lm.pk_linhamatricula = lmm.fk_linhamatricula " &
                                       "JOIN matricula m ON m.pk_matricula = lm.fk_matricula JOIN turma t ON t.pk_turma = m.fk_turma " &
                                       "WHERE pr.fk_epocarecuperacao = c.fk_epocarecuperacao AND dm.fk_modulocurricular = c.fk_modulo AND t.fk_curso = @c) AS alunos " &
                                       "FROM calendarioepocarecuperacao c LEFT JOIN disciplina d ON d.pk_disciplina = c.fk_disciplina LEFT JOIN modulocurricular mo ON mo.pk_modulocurricular = c.fk_modulo " &
                                       "LEFT JOIN professor p ON p.pk_professor = c.fk_professor WHERE c.fk_epocarecuperacao = @e " &
                                       "AND EXISTS (SELECT 1 FROM matrizcurricular mc WHERE mc.fk_curso = @c AND mc.fk_disciplina = c.fk_disciplina) " &
                                       "ORDER BY d.nomeextenso, " & If(ordemNatural, "mo.numero, mo.codigo", "mo.designacao"), "c", idCurso, "e", idEpoca).Rows
                Dim d = RDN(r, "dataprova")
                ' With ordemNatural, Modulo shows "code - designation" trimmed of spaces and
                ' dashes; otherwise it shows the designation only, matching the sort used.
                dt.Rows.Add(RS(r, "disciplina"), If(ordemNatural, (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), RS(r, "designacao")), RS(r, "docente"),
                            If(d.HasValue, d.Value.ToString("dd-MM-yyyy"), ""), RS(r, "hora"), RS(r, "sala"), RI(r, "alunos"))
            Next
            Return dt
        End Function

    End Class

    Partial Public Class ImpressoesServiceNew2

        ''' <summary>
        ''' The classification sheet of a class: (0) Numero, Nome, Disciplina1..12 (abbreviations,
        ''' the same in every row), CF1..12 (final grades, named as the map reads them), FCT, PAP_CF, CFC (course average), Averbamento, Faltas (up to the date given); (1) the grades of the
        ''' training units (UFCD modules): Numero, Nome, Disciplina, Modulo, Nota.
        ''' </summary>
        Public Function ImprimirMapa110_V2(idEscola As Integer, idTurma As Integer, dataFimFaltas As Date, porNumeroOrdem As Boolean, alfabetica As Boolean, mediaDecLei139 As Boolean,
                                           verificarAverbamento As Boolean, codigoMISI As String, incluirUFCD As Boolean) As List(Of DataTable)
            Dim cols As New List(Of String) From {"Numero:Int32", "Nome"}
            ' The twelve subject slots interleave DisciplinaN and CFN, so the columns run
            ' Disciplina1, CF1, Disciplina2 and so on.
            For n = 1 To 12 : cols.Add("Disciplina" & n) : cols.Add("CF" & n) : Next
            cols.AddRange({"FCT", "PAP_CF", "CFC", "Averbamento", "Faltas:Double"})
            Dim dt = NovaTabela("Mapa110", cols.ToArray())
            Dim ufcd = NovaTabela("Mapa110UFCD", "Numero:Int32", "Nome", "Disciplina", "Modulo", "Nota")
            ' The grades cover every class collected for the course, plus the given class, in the
            ' same way as ImprimirMapa078c.
            Dim turmas = New TurmaService().DaLista3TurmasCurso(idTurma, idEscola).Where(Function(t) t > 0).ToList()
            If Not turmas.Contains(idTurma) Then turmas.Add(idTurma)
            Dim notas = NotasModulos(turmas, 0, True)
            ' The subjects are the first 12 distinct ids in the order they appear in the grades,
            ' each with its first row supplying the abbreviation and name. Any later subject is
            ' left out of both the sheet and the average.
            Dim disciplinas = notas.Rows.Cast(Of DataRow)().GroupBy(Function(r) RI(r, "pk_disciplina")).Select(Function(g) g.First()).Take(12).ToList()
            Dim fct = New TurmaWebService().DaListaAlunosParaAvaliacaoFCT(idTurma, 1, Nothing, False)
            Dim hab As New HabilitacaoService
            Dim um As New InovarServices.Profissional.UtilsMatriculaService
            ' A default Date in dataFimFaltas is passed as Nothing. CType(Nothing, Date?) makes
            ' both branches of the If a Date?.
            Dim faltas = FaltasAlunos({idTurma}, Nothing, If(dataFimFaltas = Nothing, CType(Nothing, Date?), dataFimFaltas), False)
            ' The same flag drives both the ordering and the number shown: the process number
            ' unless porNumeroOrdem is set.
            For Each a As DataRow In AlunosOrdenados(idTurma, alfabetica, Not porNumeroOrdem).Rows
                Dim idA = RI(a, "fk_aluno")
                Dim numero = NumeroDoAluno(a, Not porNumeroOrdem)
                Dim row = dt.NewRow()
                row("Numero") = numero : row("Nome") = RS(a, "nome")
                Dim finais As New List(Of Double)
                For n = 1 To 12
                    ' Slots beyond the number of subjects are filled with "", so every row has the
                    ' same columns.
                    If n > disciplinas.Count Then
                        row("Disciplina" & n) = "" : row("CF" & n) = ""
                        Continue For
                    End If
                    Dim idD = RI(disciplinas(n - 1), "pk_disciplina")
                    row("Disciplina" & n) = If(RS(disciplinas(n - 1), "sigla") <> "", RS(disciplinas(n - 1), "sigla"), RS(disciplinas(n - 1), "nomeextenso"))
                    Dim nf = NotaFinalDisciplina(notas.Rows.Cast(Of DataRow)().Where(Function(r) RI(r, "fk_aluno") = idA AndAlso RI(r, "pk_disciplina") = idD))
                    row("CF" & n) = nf
                    ' Only non-empty final grades feed the course average, and CDbl parses them
                    ' with the current culture.
                    If nf <> "" Then finais.Add(CDbl(nf))
                Next
                Dim f = fct.FirstOrDefault(Function(x) x.FK_Aluno = idA)
                ' The FCT grade is the mean of the positive yearly grades, so 14, 0 and 16 give
                ' 15. No record, or no positive grade, gives 0, which leaves the FCT cell "".
                Dim notaFct = If(f Is Nothing, 0, {f.Nota_1Ano, f.Nota_2Ano, f.Nota_3Ano}.Where(Function(x) x > 0).DefaultIfEmpty(0).Average())
                Dim pap = hab.DaNotaPAPAlunoTurma(idA, idTurma)
                ' Rounding is half away from zero, so 14.5 shows as "15".
                row("FCT") = If(notaFct > 0, CStr(Math.Round(notaFct, MidpointRounding.AwayFromZero)), "")
                row("PAP_CF") = If(pap > 0, CStr(pap), "")
                ' MediaCurso receives the final grades, the unrounded FCT grade, PAP and
                ' mediaDecLei139. A result of 0 or less leaves CFC "", otherwise it is shown with
                ' one decimal.
                Dim media = ImpressoesService.MediaCurso(finais, notaFct, pap, mediaDecLei139)
                row("CFC") = If(media > 0, media.ToString("0.0"), "")
                ' The student's absence rows are summed, giving 0 when there are none.
                row("Faltas") = faltas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA).Sum(Function(x) RD(x, "ft"))
                row("Averbamento") = If(verificarAverbamento, um.Get_Sigla_TextoAverbamentoAluno(RI(a, "pk_matricula")).Item1, "")
                dt.Rows.Add(row)
                If incluirUFCD Then
                    ' The list includes every UFCD-flagged row of the student from all loaded
                    ' classes, including subjects beyond the twelve slots.
                    For Each r In notas.Rows.Cast(Of DataRow)().Where(Function(x) RI(x, "fk_aluno") = idA AndAlso RB(x, "ufcd"))
                        ufcd.Rows.Add(numero, RS(a, "nome"), RS(r, "nomeextenso"), (RS(r, "codigo") & " - " & RS(r, "designacao")).Trim(" "c, "-"c), RS(r, "nota"))
                    Next
                End If
            Next
            ' The sheet comes first and the UFCD table second; the UFCD table stays empty unless
            ' incluirUFCD is set.
            Return New List(Of DataTable) From {dt, ufcd}
        End Function

    End Class

End Namespace
