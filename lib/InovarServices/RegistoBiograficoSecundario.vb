Namespace InovarServices.EnsinoSecundario

    ''' <summary>
    ''' The secondary-school biographical record (S22, S23): one row per subject, with a block of
    ''' columns per school year of the student (ano{i}_AnoLetivo, ano{i}_Ano, ano{i}_Turma,
    ''' ano{i}_Numero, Ano{i}_1p, Ano{i}_2p, Ano{i}_3p, Ano{i}_1f, Ano{i}_2f, Ano{i}_cif, Ano{i}_cfd,
    ''' Ano{i}_faltas, Ano{i}_SituacaoFinalAluno, PK_Matricula{i}, ano{i}_Escola, ano{i}_PAT_PAA,
    ''' ano{i}_Curso, ano{i}_Portaria, ano{i}_TemPAT_PAA).
    ''' </summary>
    Public Class ImpressaoRegistoBiograficoService

        ''' <summary>The table of the record with numeroAnos year blocks (used when the caller gives none).</summary>
        Private Shared Function TabelaPadrao(numeroAnos As Integer) As DataTable
            ' Each block i adds 13 text columns, the integer PK_Matricula{i}, four more text
            ' columns and the Boolean ano{i}_TemPAT_PAA, for 19 columns per block.
            Dim dt As New DataTable
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Componente", GetType(String))
            ' At least one block is always built. Example: numeroAnos 3 gives blocks 1 to 3, which
            ' is 2 + 3×19 = 59 columns; 0 or less gives block 1 alone.
            For i As Integer = 1 To Math.Max(numeroAnos, 1)
                For Each c In {"ano" & i & "_AnoLetivo", "ano" & i & "_Ano", "ano" & i & "_Turma", "ano" & i & "_Numero", "Ano" & i & "_1p", "Ano" & i & "_2p", "Ano" & i & "_3p",
                               "Ano" & i & "_1f", "Ano" & i & "_2f", "Ano" & i & "_cif", "Ano" & i & "_cfd", "Ano" & i & "_faltas", "Ano" & i & "_SituacaoFinalAluno"}
                    dt.Columns.Add(c, GetType(String))
                Next
                ' NumeroBlocos counts blocks by these columns, so a caller's table must number
                ' them from 1 without gaps.
                dt.Columns.Add("PK_Matricula" & i, GetType(Integer))
                For Each c In {"ano" & i & "_Escola", "ano" & i & "_PAT_PAA", "ano" & i & "_Curso", "ano" & i & "_Portaria"}
                    dt.Columns.Add(c, GetType(String))
                Next
                dt.Columns.Add("ano" & i & "_TemPAT_PAA", GetType(Boolean))
            Next
            Return dt
        End Function

        ''' <summary>
        ''' Counts PK_Matricula1, PK_Matricula2 and so on up to the first missing one; a table with
        ''' PK_Matricula1 and PK_Matricula3 counts as 1 block.
        ''' </summary>
        Private Shared Function NumeroBlocos(dt As DataTable) As Integer
            Dim n = 0
            While dt.Columns.Contains("PK_Matricula" & (n + 1))
                n += 1
            End While
            Return n
        End Function

        Private Shared Sub Poe(r As DataRow, coluna As String, valor As Object)
            ' Writes only to columns the table has, so a caller's table with fewer columns is
            ' filled where it can be; a Nothing value becomes DBNull.
            If r.Table.Columns.Contains(coluna) Then r(coluna) = If(valor, DBNull.Value)
        End Sub

        ''' <summary>The blank record: the table (12 year blocks when dt is Nothing, 9 with comCurso) with one empty line.</summary>
        Public Function RegistoBioSecundarioVazio(comCurso As Boolean, dt As DataTable) As DataTable
            ' A caller's table is used as it is, and the 9 or 12 blocks apply only to the default
            ' table.
            Dim res = If(dt, TabelaPadrao(If(comCurso, 9, 12)))
            ' Exactly one empty row is appended, even to a caller's table that already has rows.
            res.Rows.Add(res.NewRow())
            Return res
        End Function

        ''' <summary>
        ''' The blank record with the subjects of the student's latest secondary enrolment (one line
        ''' each, without grades), repeated for numeroPaginas pages; with comCurso the course and its
        ''' decree go in the first year block.
        ''' </summary>
        Public Function RegistoBioSecundarioVazio_ComDisciplinas(pkAluno As Integer, numeroPaginas As Integer, comCurso As Boolean, dt As DataTable) As DataTable
            ' The default table has nine blocks whatever comCurso is.
            Dim res = If(dt, TabelaPadrao(9))
            ' Keeps only the latest enrolment: newest school year first, then the highest
            ' enrolment key.
            Dim mat = Db.Q("SELECT m.pk_matricula, m.fk_turma, coalesce(c.nome, '') AS curso, coalesce(c.decretolei, '') AS portaria FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                           "LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE m.fk_aluno = @a ORDER BY t.anolectivo DESC, m.pk_matricula DESC LIMIT 1", "a", pkAluno)
            ' With no enrolment, the result is one empty row, as in RegistoBioSecundarioVazio.
            If mat.Rows.Count = 0 Then
                res.Rows.Add(res.NewRow())
                Return res
            End If
            Dim m = mat.Rows(0)
            Dim disciplinas = DisciplinasDaTurma(Db.I(m, "fk_turma"))
            ' Each page repeats the whole subject list, and a numeroPaginas below 1 counts as 1.
            ' Example: 8 subjects on 2 pages give 16 rows.
            For p As Integer = 1 To Math.Max(numeroPaginas, 1)
                For Each d As Tuple(Of Integer, String, String) In disciplinas
                    Dim r = res.NewRow()
                    ' Written directly rather than through Poe, so the table must have a
                    ' Disciplina column.
                    r("Disciplina") = d.Item2
                    Poe(r, "Componente", d.Item3)
                    ' Course and decree go only in block 1, whichever school year the enrolment
                    ' belongs to.
                    If comCurso Then
                        Poe(r, "ano1_Curso", Db.Str(m, "curso"))
                        Poe(r, "ano1_Portaria", Db.Str(m, "portaria"))
                    End If
                    res.Rows.Add(r)
                Next
            Next
            ' A class with no subjects still yields one empty row.
            If res.Rows.Count = 0 Then res.Rows.Add(res.NewRow())
            Return res
        End Function

        ''' <summary>The subjects of a class (pk, name, component), in the order of its curriculum.</summary>
        Private Shared Function DisciplinasDaTurma(pkTurma As Integer) As List(Of Tuple(Of Integer, String, String))
            ' Rows are ordered by matrix order, with a missing order read as 0, and then by name
            ' (column 2).
            Dim l As New List(Of Tuple(Of Integer, String, String))
            For Each d As DataRow In Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, d.nomereduzido, '') AS nome, coalesce(mc.componente, '') AS componente FROM ofertacurricular oc " &
                                          "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "WHERE oc.fk_turma = @t ORDER BY coalesce(mc.ordem, 0), 2", "t", pkTurma).Rows
                ' Keeps the first row of each subject key, so a subject that appears in several
                ' matrix lines keeps the component found first.
                If Not l.Any(Function(x) x.Item1 = Db.I(d, "pk_disciplina")) Then l.Add(Tuple.Create(Db.I(d, "pk_disciplina"), Db.Str(d, "nome"), Db.Str(d, "componente")))
            Next
            Return l
        End Function

        ''' <summary>
        ''' The record of the student: his enrolments, oldest first, one year block each (at most
        ''' numeroAnos, or the blocks of dt), the grades of the three terms, the exam phases, the
        ''' internal and final classifications, the absences and the final situation per subject;
        ''' with comCurso the course and its decree per block. External exams (of subjects the class
        ''' does not have) come in when incluirExamesExternos. The grade legends of the classes are
        ''' added to observacoes.
        ''' </summary>
        Public Function RegistoBioSecundario(pkAluno As Integer, numeroAnos As Integer, comCurso As Boolean, incluirExamesExternos As Boolean, dt As DataTable,
                                             observacoes As List(Of String)) As DataTable
            ' A caller's table keeps its own blocks, and numeroAnos only caps how many of them are
            ' filled.
            Dim res = If(dt, TabelaPadrao(numeroAnos))
            ' Fills the smaller of the table's block count and numeroAnos, with numeroAnos taken
            ' as at least 1. Example: the 12-block table with numeroAnos 3 fills 3 blocks.
            Dim blocos = Math.Min(NumeroBlocos(res), Math.Max(numeroAnos, 1))
            ' Selects every enrolment of the student, oldest school year first, then by enrolment
            ' date and key; block n holds the nth enrolment.
            Dim mats = Db.Q("SELECT m.pk_matricula, m.fk_turma, coalesce(m.numeroordemturma, 0) AS numeroordem, coalesce(t.anolectivo, 0) AS anolectivo, coalesce(t.designacao, '') AS turma, " &
                            "coalesce(a.designacao, '') AS anoescolar, coalesce(e.nome, '') AS escola, coalesce(c.nome, '') AS curso, coalesce(c.decretolei, '') AS portaria, " &
                            "coalesce(s.descricao, '') AS situacao FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                            "LEFT JOIN escola e ON e.pk_escola = t.fk_escola LEFT JOIN curso c ON c.pk_curso = t.fk_curso LEFT JOIN situacaodamatricula s ON s.pk_situacaodamatricula = m.fk_situacaodamatricula " &
                            "WHERE m.fk_aluno = @a ORDER BY t.anolectivo, m.datamatricula, m.pk_matricula", "a", pkAluno)
            ' Takes a PAT value from an active habilitation record first, otherwise from the
            ' newest one; it is written only in the last filled block (see temPat).
            Dim pat = Db.S("SELECT pat FROM habilitacoessecundario WHERE fk_aluno = @a AND pat IS NOT NULL ORDER BY coalesce(activo, false) DESC, pk_habilitacoessecundario DESC LIMIT 1", "a", pkAluno)
            ' Rows are keyed by subject name without regard to case, so the same subject in
            ' several years shares one row and each year fills its own block.
            Dim linhas As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
            ' Returns the subject's row, creating and appending it on first use; the component
            ' given by the year that created the row is the one kept.
            Dim linha = Function(nome As String, componente As String) As DataRow
                            If Not linhas.ContainsKey(nome) Then
                                Dim nr = res.NewRow()
                                nr("Disciplina") = nome
                                Poe(nr, "Componente", componente)
                                res.Rows.Add(nr)
                                linhas(nome) = nr
                            End If
                            Return linhas(nome)
                        End Function
            Dim bloco = 0
            For Each m As DataRow In mats.Rows
                bloco += 1
                ' Enrolments beyond the block count are dropped, and because the list is oldest
                ' first, the latest enrolments are the ones lost.
                If bloco > blocos Then Exit For
                Dim pkMat = Db.I(m, "pk_matricula")
                Dim pkTurma = Db.I(m, "fk_turma")
                Dim anoLectivo = Db.I(m, "anolectivo")
                ' Grades of terms 1, 2 and 3 for this enrolment, looked up below by
                ' PautaTurma.Chave(enrolment, subject).
                Dim notas = {EnsinoBasico.Impressao.PautaTurma.Notas(0, 1, 0, False, pkMat), EnsinoBasico.Impressao.PautaTurma.Notas(0, 2, 0, False, pkMat), EnsinoBasico.Impressao.PautaTurma.Notas(0, 3, 0, False, pkMat)}
                ' Absences run from 1 September of the school year to 31 August of the next. A
                ' year of 0 is raised to 1 so that the Date constructor gets a valid year.
                Dim faltas = EnsinoBasico.Impressao.PautaTurma.Faltas(0, New Date(Math.Max(anoLectivo, 1), 9, 1), New Date(Math.Max(anoLectivo, 1) + 1, 8, 31), pkMat)
                Dim exames As New Dictionary(Of Integer, String())
                ' For each subject, slot 0 holds the name, 1 the first-phase grade, 2 the
                ' second-phase grade and 3 the final classification.
                For Each e As DataRow In Db.Q("SELECT p.fk_disciplina, coalesce(d.nomeextenso, d.nomereduzido, '') AS nome, coalesce(p.fase, 1) AS fase, coalesce(p.nota, '') AS nota, coalesce(p.cf, '') AS cf " &
                                              "FROM provaexame p JOIN disciplina d ON d.pk_disciplina = p.fk_disciplina WHERE p.fk_matricula = @m ORDER BY coalesce(p.fase, 1)", "m", pkMat).Rows
                    Dim k = Db.I(e, "fk_disciplina")
                    If Not exames.ContainsKey(k) Then exames(k) = New String() {Db.Str(e, "nome"), "", "", ""}
                    ' Any phase other than 2 counts as phase 1, and when one phase has several
                    ' rows, the later row overwrites the earlier.
                    If Db.I(e, "fase") = 2 Then exames(k)(2) = Db.Str(e, "nota").Trim() Else exames(k)(1) = Db.Str(e, "nota").Trim()
                    ' A final classification is stored only when it is not blank, so an empty cf
                    ' in a later row does not erase an earlier one.
                    If Db.Str(e, "cf").Trim() <> "" Then exames(k)(3) = Db.Str(e, "cf").Trim()
                Next
                Dim disciplinas = DisciplinasDaTurma(pkTurma)
                If incluirExamesExternos Then
                    ' Exam subjects that are outside the class curriculum are appended with an
                    ' empty component.
                    For Each kv In exames.Where(Function(x) Not disciplinas.Any(Function(d) d.Item1 = x.Key))
                        disciplinas.Add(Tuple.Create(kv.Key, kv.Value(0), ""))
                    Next
                End If
                ' True in the last block actually filled, which is the lesser of the block count
                ' and the number of enrolments. Example: 5 enrolments and 3 blocks mark block 3.
                Dim ultimoBloco = (bloco = Math.Min(blocos, mats.Rows.Count))
                For Each dsc In disciplinas
                    Dim k = EnsinoBasico.Impressao.PautaTurma.Chave(pkMat, dsc.Item1)
                    Dim nota = Function(i As Integer) If(notas(i).ContainsKey(k), notas(i)(k), "")
                    Dim f = If(faltas.ContainsKey(k), faltas(k), New Integer() {0, 0})
                    Dim ex = If(exames.ContainsKey(dsc.Item1), exames(dsc.Item1), Nothing)
                    ' A subject with no term grade, no exam and no absences this year writes
                    ' nothing, so it gets no row unless another year fills it.
                    If nota(0) = "" AndAlso nota(1) = "" AndAlso nota(2) = "" AndAlso ex Is Nothing AndAlso f(0) + f(1) = 0 Then Continue For
                    Dim r = linha(dsc.Item2, dsc.Item3)
                    ' Example: school year 2023 is shown as "2023/2024"; a year of 0 gives empty
                    ' text.
                    Poe(r, "ano" & bloco & "_AnoLetivo", If(anoLectivo > 0, anoLectivo & "/" & (anoLectivo + 1), ""))
                    Poe(r, "ano" & bloco & "_Ano", Db.Str(m, "anoescolar"))
                    Poe(r, "ano" & bloco & "_Turma", Db.Str(m, "turma"))
                    Poe(r, "ano" & bloco & "_Numero", CStr(Db.I(m, "numeroordem")))
                    Poe(r, "Ano" & bloco & "_1p", nota(0))
                    Poe(r, "Ano" & bloco & "_2p", nota(1))
                    Poe(r, "Ano" & bloco & "_3p", nota(2))
                    Poe(r, "Ano" & bloco & "_1f", If(ex Is Nothing, "", ex(1)))
                    Poe(r, "Ano" & bloco & "_2f", If(ex Is Nothing, "", ex(2)))
                    ' The internal classification is the third-term grade.
                    Poe(r, "Ano" & bloco & "_cif", nota(2))
                    ' The final classification is the exam's cf when present, otherwise the
                    ' third-term grade.
                    Poe(r, "Ano" & bloco & "_cfd", If(ex IsNot Nothing AndAlso ex(3) <> "", ex(3), nota(2)))
                    ' Sums the first two counters of the absence entry; a subject with no entry
                    ' shows 0.
                    Poe(r, "Ano" & bloco & "_faltas", CStr(f(0) + f(1)))
                    Poe(r, "Ano" & bloco & "_SituacaoFinalAluno", Db.Str(m, "situacao"))
                    Poe(r, "PK_Matricula" & bloco, pkMat)
                    Poe(r, "ano" & bloco & "_Escola", Db.Str(m, "escola"))
                    If comCurso Then
                        Poe(r, "ano" & bloco & "_Curso", Db.Str(m, "curso"))
                        Poe(r, "ano" & bloco & "_Portaria", Db.Str(m, "portaria"))
                    End If
                    ' PAT/PAA is set only on the rows of the last filled block, and only when a
                    ' PAT value was found.
                    Dim temPat = ultimoBloco AndAlso pat IsNot Nothing
                    Poe(r, "ano" & bloco & "_TemPAT_PAA", temPat)
                    Poe(r, "ano" & bloco & "_PAT_PAA", If(temPat, CStr(pat), ""))
                Next
                If observacoes IsNot Nothing Then
                    ' The legend of each class is split on "; ", and each item is added once, in
                    ' the order first seen.
                    For Each l As String In EnsinoBasico.Impressao.PautaTurma.LegendaNotas(pkTurma).Split(New String() {"; "}, StringSplitOptions.RemoveEmptyEntries)
                        If Not observacoes.Contains(l) Then observacoes.Add(l)
                    Next
                End If
            Next
            ' A student with no enrolments, or with no data in any subject, still gets one empty
            ' row.
            If res.Rows.Count = 0 Then res.Rows.Add(res.NewRow())
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_

    Partial Public Class DTOFreguesia
        ''' <summary>The record of the parish (table freguesias_misi) with this code.</summary>
        Public Shared Widening Operator CType(d As DTOFreguesia) As InovarDal.DALMISI.Freguesias_Misi
            ' Nothing converts to Nothing.
            If d Is Nothing Then Return Nothing
            ' Val reads the leading number of the code text and gives 0 for non-numeric text; CInt
            ' then rounds it. The record is built from the column name Pk_FreguesiasMISI and that
            ' number.
            Return New InovarDal.DALMISI.Freguesias_Misi("Pk_FreguesiasMISI", CInt(Val(d.Codigo)))
        End Operator
    End Class

    Partial Public Class DTOConcelho
        ''' <summary>The record of the municipality (table concelhos_misi) with this code.</summary>
        Public Shared Widening Operator CType(d As DTOConcelho) As InovarDal.DALMISI.Concelhos_Misi
            If d Is Nothing Then Return Nothing
            ' Same conversion as for DTOFreguesia, using the column Pk_ConcelhosMISI.
            Return New InovarDal.DALMISI.Concelhos_Misi("Pk_ConcelhosMISI", CInt(Val(d.Codigo)))
        End Operator
    End Class

End Namespace
