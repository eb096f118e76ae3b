Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    ''' <summary>The secondary-school biographical record (S09, S11): the student's grades, year by year.</summary>
    Partial Public Class RegBiograficoSecundarioService

        ''' <summary>
        ''' Fills dt (one row per subject, "Disciplina", then blocks of columns numbered 1 to
        ''' numeroBlocos: AnoEscolar, Ano, Turma, NumeroOrdem, PrimeiroPeriodo, SegundoPeriodo,
        ''' TerceiroPeriodo, CE, CI, FT, FI, ResultadoFinal, PK_Matricula) with the student's
        ''' enrolments in the school years anosEscolares (all when empty), oldest first, one block
        ''' each; adds the grade legends of the classes to legendas. External exams (of subjects
        ''' the class does not have) come in when incluirExamesExternos.
        ''' </summary>
        Public Function RegistoBioNew(dt As DataTable, pkAluno As Integer, anosEscolares As List(Of Integer), legendas As List(Of String), numeroBlocos As Integer,
                                      incluirExamesExternos As Boolean) As DataTable
            ' A value of Nothing becomes an empty list, which the query's cardinality test treats
            ' as every school year.
            Dim anos = If(anosEscolares, New List(Of Integer))
            ' The order (school year, enrolment date, key) numbers the blocks oldest first.
            Dim mats = Db.Q("SELECT m.pk_matricula, m.fk_turma, coalesce(m.numeroordemturma, 0) AS numeroordem, coalesce(t.anolectivo, 0) AS anolectivo, " &
                            "coalesce(t.designacao, '') AS turma, coalesce(a.designacao, '') AS anoescolar FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma " &
                            "LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano WHERE m.fk_aluno = @a AND (cardinality(@anos) = 0 OR t.fk_ano = ANY(@anos)) " &
                            "ORDER BY t.anolectivo, m.datamatricula, m.pk_matricula", "a", pkAluno, "anos", Db.Arr(anos))
            ' Indexes the rows dt already has by subject name, ignoring case, with the first row
            ' kept when names repeat, so later blocks land on existing rows.
            Dim linhas As New Dictionary(Of String, DataRow)(StringComparer.OrdinalIgnoreCase)
            For Each r As DataRow In dt.Rows
                Dim nome = Db.Str(r, "Disciplina")
                If Not linhas.ContainsKey(nome) Then linhas(nome) = r
            Next
            ' Returns the subject's row, creating one with only Disciplina set when it is missing.
            ' Because of the case-insensitive keys, "Física" and "FÍSICA" share a row.
            Dim linha = Function(nome As String) As DataRow
                            If Not linhas.ContainsKey(nome) Then
                                Dim nr = dt.NewRow()
                                nr("Disciplina") = nome
                                dt.Rows.Add(nr)
                                linhas(nome) = nr
                            End If
                            Return linhas(nome)
                        End Function
            ' The first enrolment fills the columns ending in 1, the second those ending in 2, and
            ' so on. dt needs the columns for blocks 1 to numeroBlocos.
            Dim bloco = 0
            For Each m As DataRow In mats.Rows
                bloco += 1
                ' Enrolments past numeroBlocos are ignored; with 0 blocks nothing is filled.
                If bloco > numeroBlocos Then Exit For
                Dim pkMat = Db.I(m, "pk_matricula")
                Dim pkTurma = Db.I(m, "fk_turma")
                Dim anoLectivo = Db.I(m, "anolectivo")
                ' Indexes 0, 1 and 2 hold the grades of periods 1, 2 and 3, each looked up by the
                ' key Chave builds.
                Dim notas = {Impressao.PautaTurma.Notas(0, 1, 0, False, pkMat), Impressao.PautaTurma.Notas(0, 2, 0, False, pkMat), Impressao.PautaTurma.Notas(0, 3, 0, False, pkMat)}
                ' The absences span 1 September of the school year to 31 August of the next.
                ' Math.Max turns an anolectivo of 0 into year 1, which keeps the Date constructor
                ' valid.
                Dim faltas = Impressao.PautaTurma.Faltas(0, New Date(Math.Max(anoLectivo, 1), 9, 1), New Date(Math.Max(anoLectivo, 1) + 1, 8, 31), pkMat)
                Dim exames As New Dictionary(Of Integer, String())
                ' The rows are ordered by phase, so a later phase of the same subject overwrites
                ' an earlier one. Each value holds the name, the exam grade and the cf.
                For Each e As DataRow In Db.Q("SELECT p.fk_disciplina, coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(p.nota, '') AS nota, coalesce(p.cf, '') AS cf " &
                                              "FROM provaexame p JOIN disciplina d ON d.pk_disciplina = p.fk_disciplina WHERE p.fk_matricula = @m ORDER BY coalesce(p.fase, 1)", "m", pkMat).Rows
                    exames(Db.I(e, "fk_disciplina")) = New String() {Db.Str(e, "nome"), Db.Str(e, "nota").Trim(), Db.Str(e, "cf").Trim()}
                Next
                Dim disciplinas As New List(Of Tuple(Of Integer, String))
                For Each d As DataRow In Db.Q("SELECT d.pk_disciplina, coalesce(d.nomeextenso, d.nome, '') AS nome FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                              "JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina WHERE oc.fk_turma = @t ORDER BY coalesce(mc.ordem, 0), 2", "t", pkTurma).Rows
                    disciplinas.Add(Tuple.Create(Db.I(d, "pk_disciplina"), Db.Str(d, "nome")))
                Next
                ' Exam subjects the class does not offer are added after the offered ones.
                If incluirExamesExternos Then
                    For Each kv In exames.Where(Function(x) Not disciplinas.Any(Function(d) d.Item1 = x.Key))
                        disciplinas.Add(Tuple.Create(kv.Key, kv.Value(0)))
                    Next
                End If
                For Each dsc In disciplinas
                    Dim k = Impressao.PautaTurma.Chave(pkMat, dsc.Item1)
                    Dim nota = Function(i As Integer) If(notas(i).ContainsKey(k), notas(i)(k), "")
                    Dim f = If(faltas.ContainsKey(k), faltas(k), New Integer() {0, 0})
                    Dim ex = If(exames.ContainsKey(dsc.Item1), exames(dsc.Item1), Nothing)
                    ' A subject with no grade, no exam and no absences gets no cells in this
                    ' block, and no new row.
                    If nota(0) = "" AndAlso nota(1) = "" AndAlso nota(2) = "" AndAlso ex Is Nothing AndAlso f(0) + f(1) = 0 Then Continue For
                    Dim r = linha(dsc.Item2)
                    r("AnoEscolar" & bloco) = Db.Str(m, "anoescolar")
                    r("Ano" & bloco) = If(anoLectivo > 0, anoLectivo & "/" & (anoLectivo + 1), "")
                    r("Turma" & bloco) = Db.Str(m, "turma")
                    r("NumeroOrdem" & bloco) = CStr(Db.I(m, "numeroordem"))
                    r("PrimeiroPeriodo" & bloco) = nota(0)
                    r("SegundoPeriodo" & bloco) = nota(1)
                    r("TerceiroPeriodo" & bloco) = nota(2)
                    r("CI" & bloco) = nota(2)
                    r("CE" & bloco) = If(ex Is Nothing, "", ex(1))
                    r("FT" & bloco) = CStr(f(0) + f(1))
                    r("FI" & bloco) = CStr(f(1))
                    ' The exam's cf wins when it is present and not empty: a third period of "14"
                    ' with a cf of "15" gives "15", and no exam gives "14".
                    r("ResultadoFinal" & bloco) = If(ex IsNot Nothing AndAlso ex(2) <> "", ex(2), nota(2))
                    r("PK_Matricula" & bloco) = pkMat
                Next
                ' The legends are split on "; " and appended without removing repeats across
                ' classes.
                If legendas IsNot Nothing Then
                    legendas.AddRange(Impressao.PautaTurma.LegendaNotas(pkTurma).Split(New String() {"; "}, StringSplitOptions.RemoveEmptyEntries))
                End If
            Next
            Return dt
        End Function

    End Class

    Partial Public Class MatriculasNovoLayoutService
        ''' <summary>The schools before and after the transfer, from the first of the enrolments that was transferred ({"", ""} when none).</summary>
        Public Function DaEscolaAntesEDepoisDaTransferencia(pkMatriculas As List(Of Integer)) As List(Of String)
            ' Keys are tried in order, and the first whose pair has any non-empty school is
            ' returned. A value of Nothing is handled like an empty list.
            For Each pk In If(pkMatriculas, New List(Of Integer))
                Dim l = DaEscolaAntesEDepoisDaTransferencia(pk)
                If l(0) <> "" OrElse l(1) <> "" Then Return l
            Next
            Return New List(Of String) From {"", ""}
        End Function
    End Class

End Namespace
