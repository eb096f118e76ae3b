Namespace InovarServices.GLOBAL_.MISI

    ''' <summary>The teaching levels as the ministry (MISI) defines them: the years that close a cycle.</summary>
    Partial Public Class NivelEnsino

        ''' <summary>True when the school year (grade, nomeanoescolar) is the last of its cycle: no later year of the same teaching level exists.</summary>
        Public Function GetSeUltimoAnoDoCiclo(pkAno As Integer) As Boolean
            Return Db.Int("SELECT count(*) FROM nomeanoescolar a JOIN nomeanoescolar b ON b.fk_nivelensino = a.fk_nivelensino AND b.pk_nomeanoescolar > a.pk_nomeanoescolar " &
                          "WHERE a.pk_nomeanoescolar = @a", "a", pkAno) = 0 AndAlso Db.Int("SELECT count(*) FROM nomeanoescolar WHERE pk_nomeanoescolar = @a", "a", pkAno) > 0
        End Function

    End Class

End Namespace

Namespace InovarServices.EnsinoBasico.Impressao

    ''' <summary>The certificate of qualifications of a vocational course (EB170): the modules a pupil concluded per subject.</summary>
    Partial Public Class EB170

        ''' <summary>The modules of a subject of the course and how many the pupil concluded.</summary>
        Partial Public Class ModulosDisciplina
            Public Property PK_Disciplina As Integer
            Public Property Disciplina As String = ""
            Public Property TotalModulos As Integer
            Public Property TotalModulosConcluidos As Integer
            ''' <summary>The modules concluded, as printed.</summary>
            Public ReadOnly Property NumModulos As String
                Get
                    Return TotalModulosConcluidos.ToString()
                End Get
            End Property
            ''' <summary>"concluded de total", for pupils who did not conclude them all.</summary>
            Public ReadOnly Property NumModulosTotalDe As String
                Get
                    Return TotalModulosConcluidos & " de " & TotalModulos
                End Get
            End Property
        End Class

        ''' <summary>A practical module (of the course's practical subjects) the pupil was graded in.</summary>
        Partial Public Class ModuloPratico
            Public Property Disciplina As String = ""
            Public Property Modulo As String = ""
            Public Property Nota As String = ""
            Public Property Data As Date?
        End Class

        Public ReadOnly Property SourceModulosConcluidos As New List(Of ModulosDisciplina)
        ''' <summary>The pupil's graded modules of the course's practical subjects (matrizcurricular.componentepratica), with grade and date.</summary>
        Public ReadOnly Property SourceModulosPraticos As New List(Of ModuloPratico)
        ''' <summary>True when the pupil has an enrolment of the course's last year that concluded.</summary>
        Public Property TemAnoFinalConclusao As Boolean
        Private _pkAluno As Integer
        Private _pkCurso As Integer

        ''' <summary>
        ''' Reads, for a pupil and a course, the modules of each subject of the course's matrix
        ''' (modulomatrizcurricular) and those he concluded (avaliacaomodulovocacional grade 10 or
        ''' more in any of his enrolments in the course's classes).
        ''' </summary>
        Public Sub Load(pkAluno As Integer, pkCurso As Integer)
            _pkAluno = pkAluno
            _pkCurso = pkCurso
            SourceModulosConcluidos.Clear()
            For Each r As DataRow In Db.Q("SELECT mc.fk_disciplina, coalesce(d.nomeextenso, '') AS disciplina, count(DISTINCT mm.pk_modulomatrizcurricular)::int AS total, " &
                                          "count(DISTINCT mm.pk_modulomatrizcurricular) FILTER (WHERE EXISTS (SELECT 1 FROM avaliacaomodulovocacional av JOIN matricula m ON m.pk_matricula = av.fk_matricula " &
                                          "JOIN turma t ON t.pk_turma = m.fk_turma WHERE av.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular AND m.fk_aluno = @a AND t.fk_curso = @c " &
                                          "AND av.nota ~ '^[0-9]+([.,][0-9]+)?$' AND replace(av.nota, ',', '.')::numeric >= 10))::int AS concluidos " &
                                          "FROM matrizcurricular mc JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular " &
                                          "WHERE mc.fk_curso = @c GROUP BY mc.fk_disciplina, d.nomeextenso, mc.ordem ORDER BY mc.ordem, d.nomeextenso", "a", pkAluno, "c", pkCurso).Rows
                SourceModulosConcluidos.Add(New ModulosDisciplina With {.PK_Disciplina = Db.I(r, "fk_disciplina"), .Disciplina = Db.Str(r, "disciplina"),
                                                                       .TotalModulos = Db.I(r, "total"), .TotalModulosConcluidos = Db.I(r, "concluidos")})
            Next
            SourceModulosPraticos.Clear()
            For Each r In Db.Q("SELECT DISTINCT ON (mm.pk_modulomatrizcurricular) coalesce(d.nomeextenso, '') AS disciplina, " &
                               "trim(coalesce(nullif(mm.cod, ''), mm.numero::varchar, '') || ' ' || coalesce(mm.designacao, '')) AS modulo, coalesce(av.nota, '') AS nota, av.data, " &
                               "coalesce(mc.ordem, 0) AS ordem, coalesce(mm.numero, 0) AS numero " &
                               "FROM matrizcurricular mc JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular " &
                               "JOIN avaliacaomodulovocacional av ON av.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular JOIN matricula m ON m.pk_matricula = av.fk_matricula " &
                               "JOIN turma t ON t.pk_turma = m.fk_turma WHERE mc.fk_curso = @c AND coalesce(mc.componentepratica, false) AND m.fk_aluno = @a AND t.fk_curso = @c " &
                               "ORDER BY mm.pk_modulomatrizcurricular, av.data DESC NULLS LAST", "a", pkAluno, "c", pkCurso).Rows.Cast(Of DataRow)() _
                               .OrderBy(Function(x) Db.I(x, "ordem")).ThenBy(Function(x) Db.Str(x, "disciplina")).ThenBy(Function(x) Db.I(x, "numero"))
                SourceModulosPraticos.Add(New ModuloPratico With {.Disciplina = Db.Str(r, "disciplina"), .Modulo = Db.Str(r, "modulo"), .Nota = Db.Str(r, "nota"), .Data = Db.DN(r, "data")})
            Next
            TemAnoFinalConclusao = Db.Int(
"SELECT count(*) FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma JOIN curso c ON c.pk_curso = t.fk_curso " &
                                          "WHERE m.fk_aluno = @a AND t.fk_curso = @c AND coalesce(t.anocurso, 1) >= coalesce(c.duracao, 1) " &
                                          "AND (coalesce(m.fk_situacaodamatricula, 0) = 4 OR coalesce(m.transitaextenso, '') ILIKE 'conclu%' OR coalesce(m.transitaextenso, '') ILIKE 'aprovad%')",
                                          "a", pkAluno, "c", pkCurso) > 0
        End Sub

        ''' <summary>
        ''' The attendance sentence of the certificate: "concluiu" or "frequentou" the course's year
        ''' of the class in the school year.
        ''' </summary>
        Public Function GetDescricaoFrequencia(pkTurma As Integer, pkMatricula As Integer, concluiu As Boolean, anoLetivo As Integer) As String
            Dim ano = CStr(If(Db.S("SELECT coalesce(nullif(n.nomeextensoparaturma, ''), n.designacao) FROM turma t LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = t.fk_ano WHERE t.pk_turma = @t", "t", pkTurma), ""))
            Dim anoTurma = Db.Int("SELECT coalesce(anolectivo, 0) FROM turma WHERE pk_turma = @t", "t", pkTurma)
            If anoTurma = 0 Then anoTurma = anoLetivo
            Return If(concluiu, "concluiu", "frequentou") & If(ano = "", "", " o " & ano) & " no ano letivo de " & anoTurma & "/" & (anoTurma + 1)
        End Function

    End Class

End Namespace
