Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoSecundario

    ''' <summary>
    ''' The data of the secondary-education certificates and diplomas: the subjects of a
    ''' qualification (table habilitacoessecundariodisciplina) with the grades of the 10th, 11th
    ''' and 12th grades, the exam and the final grade.
    ''' </summary>
    Partial Public Class ImpressoesService

        Private Shared Function Disciplinas(hab As DTOHabilitacoesSecundario, comComponente As Boolean) As DataTable
            Dim dt As New DataTable("Mapa001")
            For Each c In {"Disciplina", "Nota10Ano", "Nota11Ano", "Nota12Ano", "NotaExame", "NotaFinal"}
                dt.Columns.Add(c, GetType(String))
            Next
            If comComponente Then dt.Columns.Add("Componente", GetType(String))
            If hab Is Nothing Then Return dt
            For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, d.nome, h.disciplina, '') AS disciplina, coalesce(h.componente, '') AS componente, " &
                                          "coalesce(h.nota10ano, '') AS n10, coalesce(h.nota11ano, '') AS n11, coalesce(h.nota12ano, '') AS n12, coalesce(h.notaexame, '') AS ne, " &
                                          "coalesce(h.notafinal, '') AS nf FROM habilitacoessecundariodisciplina h LEFT JOIN disciplina d ON d.pk_disciplina = h.fk_disciplina " &
                                          "WHERE h.fk_habilitacoessecundario = @h ORDER BY coalesce(h.componente, ''), h.ordem, disciplina", "h", hab.PK_HabilitacoesSecundario).Rows
                Dim n = dt.NewRow()
                n("Disciplina") = Db.Str(r, "disciplina") : n("Nota10Ano") = Db.Str(r, "n10") : n("Nota11Ano") = Db.Str(r, "n11") : n("Nota12Ano") = Db.Str(r, "n12")
                n("NotaExame") = Db.Str(r, "ne") : n("NotaFinal") = Db.Str(r, "nf")
                If comComponente Then n("Componente") = Db.Str(r, "componente")
                dt.Rows.Add(n)
            Next
            Return dt
        End Function

        ''' <summary>The subjects of the qualification with their grades (certificate S01).</summary>
        Public Function ImprimirMapa001(hab As DTOHabilitacoesSecundario) As DataTable
            Return Disciplinas(hab, False)
        End Function

        ''' <summary>The same, with the training component of each subject.</summary>
        Public Function ImprimirMapa001Complemento(hab As DTOHabilitacoesSecundario) As DataTable
            Return Disciplinas(hab, True)
        End Function

        ''' <summary>The subjects of the qualification in a curriculum, with their component (certificate S05).</summary>
        Public Function ImprimirMapa005(hab As DTOHabilitacoesSecundario, fkCurriculo As Integer) As DataTable
            If hab IsNot Nothing AndAlso fkCurriculo <> 0 AndAlso hab.FK_Curriculo <> fkCurriculo Then hab = DTOHabilitacoesSecundario.Ler(hab.FK_Aluno, fkCurriculo)
            Return Disciplinas(hab, True)
        End Function

        ''' <summary>
        ''' The certificate of the exams for access (S06): one row per subject chosen (Prova), with the
        ''' pupil's name, process number and parents, the course, the final average and the date of
        ''' the enrolment's school year (its text, "2026/27").
        ''' </summary>
        Public Function ImprimirMapa006(pkMatricula As Integer, fkAnoNaTurma As Integer, anoLectivo As String, disciplinas As List(Of DTODisciplinaImpressaoS6)) As DataTable
            Dim dt As New DataTable("Mapa006")
            For Each c In {"Prova", "NomeAluno", "NumProcessAluno", "NomePai", "NomeMae", "Curso", "MediaFinalCurso", "data"}
                dt.Columns.Add(c, GetType(String))
            Next
            Dim al = Db.Q("SELECT coalesce(i.nome, '') AS nome, coalesce(i.numeroprocesso, 0) AS processo, coalesce(i.pai, '') AS pai, coalesce(i.mae, '') AS mae, " &
                          "coalesce(c.nome, '') AS curso, coalesce((SELECT h.media::text FROM habilitacoessecundario h WHERE h.fk_aluno = m.fk_aluno AND coalesce(h.activo, true) " &
                          "ORDER BY h.pk_habilitacoessecundario DESC LIMIT 1), '') AS media FROM matricula m JOIN identaluno i ON i.pk_identaluno = m.fk_aluno " &
                          "LEFT JOIN turma t ON t.pk_turma = m.fk_turma LEFT JOIN curso c ON c.pk_curso = t.fk_curso WHERE m.pk_matricula = @m", "m", pkMatricula)
            If al.Rows.Count = 0 Then Return dt
            Dim a = al.Rows(0)
            Dim fim = Db.S("SELECT p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", CInt(Val(Left(If(anoLectivo, ""), 4))))
            Dim data = If(fim Is Nothing OrElse IsDBNull(fim), Date.Today, CDate(fim)).ToString("dd-MM-yyyy")
            For Each disc In If(disciplinas, New List(Of DTODisciplinaImpressaoS6)).Where(Function(x) x.DisciplinaSelecionada)
                Dim r = dt.NewRow()
                r("Prova") = disc.NomeExtenso : r("NomeAluno") = Db.Str(a, "nome") : r("NumProcessAluno") = Db.I(a, "processo").ToString()
                r("NomePai") = Db.Str(a, "pai") : r("NomeMae") = Db.Str(a, "mae") : r("Curso") = Db.Str(a, "curso") : r("MediaFinalCurso") = Db.Str(a, "media") : r("data") = data
                dt.Rows.Add(r)
            Next
            Return dt
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoSecundario

    ''' <summary>The enrolments of secondary education.</summary>
    Partial Public Class MatriculasService

        ''' <summary>The pupils of a class numbered 1, 2, ... in the order of their numbers in it (those without one last, by name).</summary>
        Public Function AcertaNumeracaoDaTurma(alunos As List(Of DTOAlunosTurma), pkTurma As Integer) As List(Of DTOAlunosTurma)
            Dim l = If(alunos, New List(Of DTOAlunosTurma)).OrderBy(Function(a) If(a.NumeroOrdemTurma > 0, 0, 1)).ThenBy(Function(a) a.NumeroOrdemTurma).ThenBy(Function(a) a.NomeAluno).ToList()
            For ix As Integer = 0 To l.Count - 1
                l(ix).NumeroOrdemTurma = ix + 1
            Next
            Return l
        End Function

        ''' <summary>
        ''' The subjects of an enrolment for the terms (termos) of the school year: the subjects of
        ''' its class when "F" (attendance) is asked, those with no grade only when semNotas; the
        ''' national exams of the phases asked ("1F", "2F", "3F"; a review "1R".."3R" counts as its
        ''' phase), of the class's subjects only unless externos, marked as entrance exams when
        ''' ingresso; removerCIFNegativas drops the subjects whose internal final grade is below 10.
        ''' </summary>
        Public Function DaListaDisciplinasAlunoTermos(pkMatricula As Integer, tipos As List(Of String), anoLectivo As Integer, externos As Boolean, semNotas As Boolean,
                                                      ingresso As Boolean, removerCIFNegativas As Boolean) As List(Of DTODisciplinaImpressaoS6)
            tipos = If(tipos, New List(Of String))
            Dim res As New List(Of DTODisciplinaImpressaoS6)
            Dim nomes As New HashSet(Of String)
            Dim cifNegativa = Function(s As String) As Boolean
                                  Dim v As Double
                                  Return removerCIFNegativas AndAlso Double.TryParse(If(s, "").Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, v) AndAlso v < 10
                              End Function
            If tipos.Contains("F") Then
                For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS nome, (SELECT av.nota FROM avaliacaodisciplina av WHERE av.fk_matricula = m.pk_matricula " &
                                              "AND av.fk_disciplina = d.pk_disciplina ORDER BY av.periodo DESC LIMIT 1) AS nota FROM matricula m JOIN ofertacurricular oc ON oc.fk_turma = m.fk_turma " &
                                              "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                              "WHERE m.pk_matricula = @m ORDER BY mc.ordem, d.nomeextenso", "m", pkMatricula).Rows
                    Dim nota = Db.Str(r, "nota").Trim()
                    If nota = "" AndAlso Not semNotas Then Continue For
                    If cifNegativa(nota) Then Continue For
                    If nomes.Add(Db.Str(r, "nome")) Then res.Add(New DTODisciplinaImpressaoS6 With {.NomeExtenso = Db.Str(r, "nome"), .DisciplinaSelecionada = True})
                Next
            End If
            Dim fases = tipos.Where(Function(t) t.Length = 2 AndAlso Char.IsDigit(t(0))).Select(Function(t) CInt(Char.GetNumericValue(t(0)))).Distinct().ToArray()
            If fases.Length > 0 Then
                For Each r As DataRow In Db.Q("SELECT coalesce(d.nomeextenso, d.nome, '') AS nome, coalesce(p.cf, '') AS cf FROM provaexame p JOIN disciplina d ON d.pk_disciplina = p.fk_disciplina " &
                                              "JOIN matricula m ON m.pk_matricula = p.fk_matricula WHERE p.fk_matricula = @m AND (p.anolectivo IS NULL OR p.anolectivo = @a) " &
                                              "AND coalesce(p.fase, 1) = ANY(@f) AND (@ext OR EXISTS (SELECT 1 FROM ofertacurricular oc JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular " &
                                              "WHERE oc.fk_turma = m.fk_turma AND mc.fk_disciplina = p.fk_disciplina)) ORDER BY p.fase, d.nomeextenso",
                                              "m", pkMatricula, "a", anoLectivo, "f", fases, "ext", externos).Rows
                    If cifNegativa(Db.Str(r, "cf")) Then Continue For
                    If nomes.Add(Db.Str(r, "nome")) Then res.Add(New DTODisciplinaImpressaoS6 With {.NomeExtenso = Db.Str(r, "nome"), .Ingresso = ingresso, .DisciplinaSelecionada = True})
                Next
            End If
            Return res
        End Function

    End Class

End Namespace
