Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The limits of a term (or semester) for the grade sheets.</summary>
    Partial Public Class DadosPeriodoParaPautas
        ''' <summary>First day of the term itself.</summary>
        Public Property DataInicioPeriodo As Date
        ''' <summary>First day counted for absences: the term's start, or the year's start when absences add up over the year.</summary>
        Public Property DataInicio As Date
        ''' <summary>Last day of the term.</summary>
        Public Property DataTermo As Date
        ''' <summary>Last day at which an enrolment's situation counts for the sheet (end of the term).</summary>
        Public Property DataMaxSituacaoEF As Date
        Public Property Periodo As Integer
        ''' <summary>The name of the term or semester, e.g. "3.º Período".</summary>
        Public Property DescricaoPeriodo As String = ""
    End Class

    ''' <summary>How the students of a sheet are ordered.</summary>
    Public Enum SortBy
        AlunoPelaPauta = 0
        PauteInt = 1
        AlunoPorOrdemAlfabetica = 2
    End Enum

    ''' <summary>The statistics of a grade sheet: positive/negative counts per subject and the table of levels.</summary>
    Partial Public Class EstatisticaPauta
        ''' <summary>PP_DiscN / PN_DiscN (percentages) and TP_DiscN / TN_DiscN (totals) of positive and negative grades.</summary>
        Public Property DictionaryPosNeg As New Dictionary(Of String, Object)
        ''' <summary>One row per subject and level: Disciplina, Coluna, Nivel, Total, Percentagem.</summary>
        Public Property DTNiveis As New DataTable
    End Class

    Partial Public Class Helper

        ''' <summary>
        ''' The dates of a term from the six limits of the year (start and end of the three
        ''' terms, in order). Absences are counted from the term's start when
        ''' totalAulasFaltasPorPeriodo, else from the year's start.
        ''' </summary>
        Public Shared Function BuildDatasPeriodos(periodo As Integer, listaDatasPeriodos As List(Of Date), Optional totalAulasFaltasPorPeriodo As Boolean = True) As DadosPeriodoParaPautas
            Dim p = Math.Max(1, Math.Min(3, periodo))
            Dim r As New DadosPeriodoParaPautas With {.Periodo = p, .DescricaoPeriodo = p & ".º Período"}
            If listaDatasPeriodos Is Nothing OrElse listaDatasPeriodos.Count < p * 2 Then
                r.DataInicioPeriodo = Date.MinValue : r.DataInicio = Date.MinValue
                r.DataTermo = Date.MaxValue : r.DataMaxSituacaoEF = Date.MaxValue
                Return r
            End If
            r.DataInicioPeriodo = listaDatasPeriodos((p - 1) * 2)
            r.DataTermo = listaDatasPeriodos((p - 1) * 2 + 1)
            r.DataInicio = If(totalAulasFaltasPorPeriodo, r.DataInicioPeriodo, listaDatasPeriodos(0))
            r.DataMaxSituacaoEF = r.DataTermo
            Return r
        End Function

        ''' <summary>
        ''' Like BuildDatasPeriodos, but for a class whose year is organised in semesters (an
        ''' organizacao of the class's school year with periods whose periodoclassico is the
        ''' term) the limits come from that semester.
        ''' </summary>
        Public Shared Function GetDatasSemestresOuPeriodos(pkTurma As Integer, periodo As Integer, listaDatasPeriodos As List(Of Date), totalAulasFaltasPorPeriodo As Boolean) As DadosPeriodoParaPautas
            Dim dt = Db.Q("SELECT op.inicio, op.fim, coalesce(op.designacao, '') AS designacao, (SELECT min(o2.inicio) FROM organizacaoperiodo o2 WHERE o2.fk_organizacao = o.pk_organizacao AND NOT o2.intercalar) AS inicioano " &
                          "FROM turma t JOIN organizacao o ON o.anoletivo = t.anolectivo AND o.disponivel " &
                          "JOIN organizacaoperiodo op ON op.fk_organizacao = o.pk_organizacao AND NOT op.intercalar AND op.periodoclassico = @p " &
                          "WHERE t.pk_turma = @t ORDER BY op.inicio DESC LIMIT 1", "t", pkTurma, "p", periodo)
            If dt.Rows.Count = 0 OrElse IsDBNull(dt.Rows(0)("inicio")) Then Return BuildDatasPeriodos(periodo, listaDatasPeriodos, totalAulasFaltasPorPeriodo)
            Dim r = dt.Rows(0)
            Dim res As New DadosPeriodoParaPautas With {.Periodo = periodo, .DataInicioPeriodo = Db.D(r, "inicio"), .DescricaoPeriodo = Db.Str(r, "designacao")}
            res.DataTermo = If(IsDBNull(r("fim")), Date.MaxValue, Db.D(r, "fim"))
            res.DataInicio = If(totalAulasFaltasPorPeriodo OrElse IsDBNull(r("inicioano")), res.DataInicioPeriodo, Db.D(r, "inicioano"))
            res.DataMaxSituacaoEF = res.DataTermo
            Return res
        End Function

    End Class

    ''' <summary>
    ''' The common work of the grade sheets (pautas): the students of a class, their grades per
    ''' subject (avaliacaodisciplina) and absences (faltaaluno) in a date range, the legends.
    ''' </summary>
    Friend Module PautaTurma

        Friend Class Disc
            Public Id As Integer
            Public Nome As String = ""
        End Class

        ''' <summary>The subjects (id and short name) of any list the sheets receive.</summary>
        Friend Function Disciplinas(lista As IEnumerable) As List(Of Disc)
            Dim l As New List(Of Disc)
            If lista Is Nothing Then Return l
            For Each o In lista
                If o Is Nothing Then Continue For
                If TypeOf o Is DTODisciplinasTurma Then
                    Dim d = DirectCast(o, DTODisciplinasTurma)
                    l.Add(New Disc With {.Id = d.FK_Disciplina, .Nome = If(d.Abreviatura <> "", d.Abreviatura, d.Nome)})
                ElseIf TypeOf o Is DTODisciplina Then
                    Dim d = DirectCast(o, DTODisciplina)
                    l.Add(New Disc With {.Id = d.PK_Disciplina, .Nome = If(d.NomeReduzido <> "", d.NomeReduzido, If(d.Abreviatura <> "", d.Abreviatura, d.Nome))})
                ElseIf TypeOf o Is Integer Then
                    Dim id = CInt(o)
                    Dim nome = Db.S("SELECT coalesce(nullif(nomereduzido, ''), nomeextenso, '') FROM disciplina WHERE pk_disciplina = @d", "d", id)
                    l.Add(New Disc With {.Id = id, .Nome = If(nome Is Nothing, "", CStr(nome))})
                ElseIf TypeOf o Is KeyValuePair(Of Integer, DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv) Then
                    Dim kv = DirectCast(o, KeyValuePair(Of Integer, DALDTOs.ProvasEquivFreq.DTODisciplinaProvaEquiv))
                    l.Add(New Disc With {.Id = kv.Key, .Nome = kv.Value.Abreviatura})
                End If
            Next
            Return l
        End Function

        ''' <summary>The name as the sheet prints it: whole, first and last name, or none.</summary>
        Friend Function NomeAluno(nome As String, formato As FormatoNomeAluno) As String
            nome = If(nome, "").Trim()
            Select Case formato
                Case FormatoNomeAluno.Omitido
                    Return ""
                Case FormatoNomeAluno.Abreviado
                    Dim p = nome.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If p.Length <= 2 Then Return nome
                    Return p(0) & " " & p(p.Length - 1)
                Case Else
                    Return nome
            End Select
        End Function

        ''' <summary>
        ''' The students enrolled in a class (or one enrolment) up to dataMax: pk_matricula,
        ''' fk_aluno, numero (process number or number in the class), processo, nome,
        ''' fk_situacao, situacao, datasituacao, fk_ano.
        ''' </summary>
        Friend Function Alunos(pkTurma As Integer, dataMax As Date, numProcesso As Boolean, alfabetica As Boolean, Optional pkMatricula As Integer = 0) As DataTable
            Return Db.Q("SELECT m.pk_matricula, m.fk_aluno, coalesce(m.numeroordemturma, 0) AS numeroturma, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.nome, '') AS nome, " &
                        "coalesce(m.fk_situacaodamatricula, 0) AS fk_situacao, coalesce(s.descricao, '') AS situacao, m.datasituacaodamatricula AS datasituacao, coalesce(m.fk_anonaturma, t.fk_ano) AS fk_ano, " &
                        "CASE WHEN @np THEN coalesce(i.numeroprocesso, 0) ELSE coalesce(m.numeroordemturma, 0) END AS numero " &
                        "FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                        "LEFT JOIN situacaomatricula s ON s.pk_situacaomatricula = m.fk_situacaodamatricula " &
                        "WHERE (m.fk_turma = @t OR @t = 0) AND (@m = 0 OR m.pk_matricula = @m) AND (m.datamatricula IS NULL OR m.datamatricula <= @d) " &
                        "ORDER BY CASE WHEN @al THEN i.nome END, CASE WHEN @np THEN i.numeroprocesso ELSE m.numeroordemturma END, i.nome",
                        "t", pkTurma, "m", pkMatricula, "d", dataMax, "np", numProcesso, "al", alfabetica)
        End Function

        ''' <summary>True when the enrolment left the class (transferred or annulled) on or before the date.</summary>
        Friend Function Saiu(r As DataRow, ate As Date) As Boolean
            Dim s = Db.I(r, "fk_situacao")
            If s <> SituacaoMatricula.Transferido AndAlso s <> SituacaoMatricula.Anulado Then Return False
            Dim d = Db.DN(r, "datasituacao")
            Return Not d.HasValue OrElse d.Value <= ate
        End Function

        Friend Function Chave(mat As Integer, disc As Integer) As String
            Return mat & "|" & disc
        End Function

        ''' <summary>
        ''' The grades of the class (or one enrolment) in a term, or in an evaluation moment
        ''' (semesters) when idMomento is not 0; interim grades when intercalar.
        ''' </summary>
        Friend Function Notas(pkTurma As Integer, periodo As Integer, idMomento As Integer, intercalar As Boolean, Optional pkMatricula As Integer = 0) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            For Each r As DataRow In Db.Q("SELECT av.fk_matricula, av.fk_disciplina, coalesce(av.nota, '') AS nota FROM avaliacaodisciplina av JOIN matricula m ON m.pk_matricula = av.fk_matricula " &
                                          "WHERE (m.fk_turma = @t OR @t = 0) AND (@m = 0 OR av.fk_matricula = @m) AND coalesce(av.intercalar, false) = @i " &
                                          "AND ((@mo <> 0 AND av.fk_organizacaoperiodo = @mo) OR (@mo = 0 AND av.periodo = @p AND av.fk_organizacaoperiodo IS NULL))",
                                          "t", pkTurma, "m", pkMatricula, "i", intercalar, "mo", idMomento, "p", periodo).Rows
                d(Chave(Db.I(r, "fk_matricula"), Db.I(r, "fk_disciplina"))) = Db.Str(r, "nota").Trim()
            Next
            Return d
        End Function

        ''' <summary>Justified and unjustified absences (in lesson times) per enrolment and subject between two dates.</summary>
        Friend Function Faltas(pkTurma As Integer, inicio As Date, termo As Date, Optional pkMatricula As Integer = 0) As Dictionary(Of String, Integer())
            Dim d As New Dictionary(Of String, Integer())
            For Each r As DataRow In Db.Q("SELECT f.fk_matricula, f.fk_disciplina, sum(CASE WHEN f.justificada THEN coalesce(f.tempos, 1) ELSE 0 END) AS fj, " &
                                          "sum(CASE WHEN f.justificada THEN 0 ELSE coalesce(f.tempos, 1) END) AS fi FROM faltaaluno f JOIN matricula m ON m.pk_matricula = f.fk_matricula " &
                                          "WHERE (m.fk_turma = @t OR @t = 0) AND (@m = 0 OR f.fk_matricula = @m) AND f.data >= @i AND f.data <= @f GROUP BY f.fk_matricula, f.fk_disciplina",
                                          "t", pkTurma, "m", pkMatricula, "i", inicio.Date, "f", termo.Date).Rows
                d(Chave(Db.I(r, "fk_matricula"), Db.I(r, "fk_disciplina"))) = New Integer() {CInt(r("fj")), CInt(r("fi"))}
            Next
            Return d
        End Function

        ''' <summary>The legend of the qualitative grades of the class's school and level: "V - Descrição; ...".</summary>
        Friend Function LegendaNotas(pkTurma As Integer) As String
            Dim dt = Db.Q("SELECT DISTINCT ta.valor, ta.descricao, coalesce(ta.ordem, 0) AS ordem FROM turma t LEFT JOIN nomeanoescolar a ON a.pk_nomeanoescolar = t.fk_ano " &
                          "JOIN tipoavaliacao ta ON (ta.fk_escola = t.fk_escola OR ta.fk_escola IS NULL) AND (ta.fk_nivelensino = coalesce(t.fk_nivelensino, a.fk_nivelensino) OR ta.fk_nivelensino IS NULL) " &
                          "WHERE t.pk_turma = @t AND coalesce(ta.activo, true) AND coalesce(ta.descricao, '') <> '' ORDER BY 3, 1", "t", pkTurma)
            Return String.Join("; ", dt.Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "valor").Trim() & " - " & Db.Str(r, "descricao").Trim()))
        End Function

        ''' <summary>The annotations (averbamentos) of the enrolments of a class in a term: text per enrolment.</summary>
        Friend Function Averbamentos(pkTurma As Integer, periodo As Integer, Optional pkMatricula As Integer = 0) As Dictionary(Of Integer, String)
            Dim d As New Dictionary(Of Integer, String)
            For Each r As DataRow In Db.Q("SELECT a.fk_matricula, trim(coalesce(a.tipo, '') || ' ' || coalesce(a.descricao, '')) AS texto FROM averbamento a JOIN matricula m ON m.pk_matricula = a.fk_matricula " &
                                          "WHERE (m.fk_turma = @t OR @t = 0) AND (@m = 0 OR a.fk_matricula = @m) AND a.periodo <= @p ORDER BY a.fk_matricula, a.periodo, a.data",
                                          "t", pkTurma, "m", pkMatricula, "p", periodo).Rows
                Dim k = Db.I(r, "fk_matricula")
                d(k) = If(d.ContainsKey(k), d(k) & "; ", "") & Db.Str(r, "texto")
            Next
            Return d
        End Function

        ''' <summary>The kinds of annotation (legal paragraphs, alíneas) that occur in a class up to a term.</summary>
        Friend Function Alineas(pkTurma As Integer, periodo As Integer) As String
            Return String.Join("; ", Db.Q("SELECT DISTINCT trim(a.tipo) AS tipo FROM averbamento a JOIN matricula m ON m.pk_matricula = a.fk_matricula " &
                                          "WHERE m.fk_turma = @t AND a.periodo <= @p AND coalesce(trim(a.tipo), '') <> '' ORDER BY 1", "t", pkTurma, "p", periodo) _
                                   .Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "tipo")))
        End Function

        ''' <summary>Options of one grade sheet.</summary>
        Friend Class Opcoes
            Public PkTurma As Integer
            Public PkMatricula As Integer
            Public Periodo As Integer
            Public IdMomento As Integer
            Public Intercalar As Boolean
            Public Inicio As Date = Date.MinValue
            Public Termo As Date = Date.MaxValue
            Public DataMax As Date = Date.MaxValue
            Public NumProcesso As Boolean
            Public Alfabetica As Boolean
            Public FormatoNome As FormatoNomeAluno = FormatoNomeAluno.Completo
            Public ComAverbamento As Boolean
            Public ComCF As Boolean
            Public Trancado As Boolean
            Public IncluiSaidos As Boolean = True
        End Class

        ''' <summary>
        ''' A grade sheet: one row per student, with DiscN (grade), FJN/FIN/FTN (absences) and
        ''' CFN (final grade, the 3rd term's, when asked) for each subject N of the list, the
        ''' totals, the annotation and the legends (LegendaNota(s), Alineas, LegendaAlinea).
        ''' </summary>
        Friend Function Pauta(o As Opcoes, lDisciplinas As IEnumerable) As DataTable
            Dim discs = Disciplinas(lDisciplinas)
            Dim dt As New DataTable("Pauta")
            For Each c In {"PK_Matricula", "PK_Aluno", "Numero", "NumeroProcesso"}
                dt.Columns.Add(c, GetType(Integer))
            Next
            For Each c In {"NomeAluno", "Nome", "Situacao"}
                dt.Columns.Add(c, GetType(String))
            Next
            For ix = 1 To discs.Count
                dt.Columns.Add("Disc" & ix, GetType(String))
                dt.Columns.Add("NomeDisc" & ix, GetType(String))
                dt.Columns.Add("FJ" & ix, GetType(Integer))
                dt.Columns.Add("FI" & ix, GetType(Integer))
                dt.Columns.Add("FT" & ix, GetType(Integer))
                dt.Columns.Add("CF" & ix, GetType(String))
            Next
            For Each c In {"TotalFJ", "TotalFI", "TotalFaltas"}
                dt.Columns.Add(c, GetType(Integer))
            Next
            For Each c In {"Averbamento", "LegendaNota", "LegendaNotas", "Alineas", "LegendaAlinea", "Periodo"}
                dt.Columns.Add(c, GetType(String))
            Next

            Dim alunos = PautaTurma.Alunos(o.PkTurma, o.DataMax, o.NumProcesso, o.Alfabetica, o.PkMatricula)
            Dim notas = PautaTurma.Notas(o.PkTurma, o.Periodo, o.IdMomento, o.Intercalar, o.PkMatricula)
            Dim cfs = If(o.ComCF, PautaTurma.Notas(o.PkTurma, 3, 0, False, o.PkMatricula), New Dictionary(Of String, String))
            Dim faltas = PautaTurma.Faltas(o.PkTurma, o.Inicio, o.Termo, o.PkMatricula)
            Dim averbs = If(o.ComAverbamento, PautaTurma.Averbamentos(o.PkTurma, o.Periodo, o.PkMatricula), New Dictionary(Of Integer, String))
            Dim legenda = If(o.PkTurma <> 0, LegendaNotas(o.PkTurma), "")
            Dim alineasTxt = If(o.PkTurma <> 0, PautaTurma.Alineas(o.PkTurma, o.Periodo), "")

            For Each a As DataRow In alunos.Rows
                Dim fora = Saiu(a, o.DataMax)
                If fora AndAlso Not o.IncluiSaidos Then Continue For
                Dim mat = Db.I(a, "pk_matricula")
                Dim r = dt.NewRow()
                r("PK_Matricula") = mat
                r("PK_Aluno") = Db.I(a, "fk_aluno")
                r("Numero") = Db.I(a, "numero")
                r("NumeroProcesso") = Db.I(a, "processo")
                r("NomeAluno") = NomeAluno(Db.Str(a, "nome"), o.FormatoNome)
                r("Nome") = r("NomeAluno")
                r("Situacao") = If(fora, Db.Str(a, "situacao"), "")
                Dim tj = 0, ti = 0
                For ix = 1 To discs.Count
                    Dim k = Chave(mat, discs(ix - 1).Id)
                    r("NomeDisc" & ix) = discs(ix - 1).Nome
                    r("Disc" & ix) = If(fora AndAlso o.Trancado, "--", If(notas.ContainsKey(k), notas(k), ""))
                    Dim f = If(faltas.ContainsKey(k), faltas(k), New Integer() {0, 0})
                    r("FJ" & ix) = f(0) : r("FI" & ix) = f(1) : r("FT" & ix) = f(0) + f(1)
                    tj += f(0) : ti += f(1)
                    r("CF" & ix) = If(cfs.ContainsKey(k), cfs(k), "")
                Next
                r("TotalFJ") = tj : r("TotalFI") = ti : r("TotalFaltas") = tj + ti
                r("Averbamento") = If(averbs.ContainsKey(mat), averbs(mat), "")
                r("LegendaNota") = legenda : r("LegendaNotas") = legenda
                r("Alineas") = alineasTxt : r("LegendaAlinea") = alineasTxt
                r("Periodo") = CStr(o.Periodo)
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

        ''' <summary>A grade is negative when it is a number below the pass mark (3 on the 1-5 scale, 10 on 0-20) or a failing mention.</summary>
        Friend Function Positiva(nota As String) As Boolean?
            nota = If(nota, "").Trim()
            If nota = "" OrElse nota = "--" Then Return Nothing
            Dim v As Double
            If Double.TryParse(nota.Replace(",", "."), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, v) Then
                Return If(v > 5, v >= 9.5, v >= 3)
            End If
            Select Case nota.ToUpperInvariant()
                Case "I", "NS", "INS", "INSUFICIENTE", "NÃO SATISFAZ", "NAO SATISFAZ", "NA", "NÃO APTO"
                    Return False
                Case Else
                    Return True
            End Select
        End Function

        ''' <summary>
        ''' Counts positive and negative grades per subject column of a sheet (DiscN, or CFN
        ''' when comCF) and the number of students at each level.
        ''' </summary>
        Friend Function Estatistica(dt As DataTable, lDisciplinas As IEnumerable, comCF As Boolean, niveis As IEnumerable(Of String)) As EstatisticaPauta
            Dim discs = Disciplinas(lDisciplinas)
            Dim res As New EstatisticaPauta
            res.DTNiveis.Columns.Add("Disciplina", GetType(String))
            res.DTNiveis.Columns.Add("Coluna", GetType(Integer))
            res.DTNiveis.Columns.Add("Nivel", GetType(String))
            res.DTNiveis.Columns.Add("Total", GetType(Integer))
            res.DTNiveis.Columns.Add("Percentagem", GetType(Double))
            For ix = 1 To discs.Count
                Dim col = If(comCF AndAlso dt.Columns.Contains("CF" & ix) AndAlso dt.Rows.Cast(Of DataRow)().Any(Function(x) Not IsDBNull(x("CF" & ix)) AndAlso CStr(x("CF" & ix)) <> ""), "CF" & ix, "Disc" & ix)
                Dim valores = If(dt.Columns.Contains(col), dt.Rows.Cast(Of DataRow)().Select(Function(x) If(IsDBNull(x(col)), "", CStr(x(col)).Trim())).ToList(), New List(Of String))
                Dim pos = valores.Where(Function(v) Positiva(v).GetValueOrDefault(False)).Count()
                Dim neg = valores.Where(Function(v) Not Positiva(v).GetValueOrDefault(True)).Count()
                Dim tot = pos + neg
                res.DictionaryPosNeg("TP_Disc" & ix) = pos
                res.DictionaryPosNeg("TN_Disc" & ix) = neg
                res.DictionaryPosNeg("PP_Disc" & ix) = If(tot = 0, 0, Math.Round(pos * 100.0 / tot, 1))
                res.DictionaryPosNeg("PN_Disc" & ix) = If(tot = 0, 0, Math.Round(neg * 100.0 / tot, 1))
                Dim lvl = If(niveis IsNot Nothing AndAlso niveis.Any(), niveis.ToList(), valores.Where(Function(v) v <> "" AndAlso v <> "--").Distinct().OrderBy(Function(v) v).ToList())
                For Each n In lvl
                    Dim c = valores.Where(Function(v) String.Equals(v, n, StringComparison.OrdinalIgnoreCase)).Count()
                    res.DTNiveis.Rows.Add(discs(ix - 1).Nome, ix, n, c, If(tot = 0, 0, Math.Round(c * 100.0 / tot, 1)))
                Next
            Next
            Return res
        End Function

    End Module

End Namespace
