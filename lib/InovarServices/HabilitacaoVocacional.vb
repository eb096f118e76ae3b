Imports InovarServices.DALDTOs

Namespace InovarServices.EnsinoBasico

    Partial Public Class HabilitacaoService

        ''' <summary>A pupil's qualification in a vocational course: the course's subjects with their modules and his grades.</summary>
        Partial Public Class HabilitacaoVocacional
            Public Property FK_Curso As Integer
            Public Property Curso As String = ""
            Public Property Disciplinas As New List(Of DisciplinaHabilitacaoVocacional)
        End Class

        ''' <summary>A subject of the course's matrix (matrizcurricular), in its order.</summary>
        Partial Public Class DisciplinaHabilitacaoVocacional
            Public Property FK_Disciplina As Integer
            Public Property NomeDisciplina As String = ""
            Public Property Ordem As Integer
            Public Property Modulos As New List(Of ModuloHabilitacaoVocacional)
        End Class

        ''' <summary>A module of the subject (modulomatrizcurricular): its school year (key and name) and the pupil's latest grade and its date.</summary>
        Partial Public Class ModuloHabilitacaoVocacional
            Public Property FK_Ano As Integer
            Public Property Ano As String = ""
            Public Property NomeModulo As String = ""
            Public Property NotaModulo As String
            Public Property DataNotaModulo As Date?
        End Class

        ''' <summary>
        ''' The pupil's qualifications, one per course of the classes he was enrolled in: each subject of
        ''' the course's matrix with its modules and, per module, his latest grade (avaliacaomodulovocacional)
        ''' in any of his enrolments in the course's classes (Nothing when not graded).
        ''' </summary>
        Public Function GetHabilitacao(idAluno As Integer) As List(Of HabilitacaoVocacional)
            Dim res As New List(Of HabilitacaoVocacional)
            For Each r As DataRow In Db.Q("SELECT c.pk_curso, coalesce(c.nome, '') AS curso, mc.pk_matrizcurricular, coalesce(mc.fk_disciplina, 0) AS fk_disciplina, " &
                                          "coalesce(d.nomeextenso, d.nome, '') AS disciplina, coalesce(mc.ordem, 0) AS ordem, coalesce(mm.ano, 0) AS fk_ano, " &
                                          "coalesce(nullif(n.nomeextensoparaturma, ''), n.designacao, '') AS ano, coalesce(nullif(mm.designacao, ''), nullif(mm.cod, ''), mm.numero::varchar, '') AS modulo, " &
                                          "av.nota, av.data FROM curso c JOIN matrizcurricular mc ON mc.fk_curso = c.pk_curso JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                                          "JOIN modulomatrizcurricular mm ON mm.fk_matrizcurricular = mc.pk_matrizcurricular LEFT JOIN nomeanoescolar n ON n.pk_nomeanoescolar = mm.ano " &
                                          "LEFT JOIN LATERAL (SELECT x.nota, x.data FROM avaliacaomodulovocacional x JOIN matricula m ON m.pk_matricula = x.fk_matricula JOIN turma t ON t.pk_turma = m.fk_turma " &
                                          "WHERE m.fk_aluno = @a AND t.fk_curso = c.pk_curso AND x.fk_modulomatrizcurricular = mm.pk_modulomatrizcurricular " &
                                          "ORDER BY x.data DESC NULLS LAST, x.pk_avaliacaomodulovocacional DESC LIMIT 1) av ON true " &
                                          "WHERE c.pk_curso IN (SELECT t.fk_curso FROM matricula m JOIN turma t ON t.pk_turma = m.fk_turma WHERE m.fk_aluno = @a) " &
                                          "ORDER BY c.pk_curso, mc.ordem, mc.pk_matrizcurricular, mm.numero, mm.pk_modulomatrizcurricular", "a", idAluno).Rows
                Dim idCurso = Db.I(r, "pk_curso")
                Dim hab = res.FirstOrDefault(Function(h) h.FK_Curso = idCurso)
                If hab Is Nothing Then
                    hab = New HabilitacaoVocacional With {.FK_Curso = idCurso, .Curso = Db.Str(r, "curso")}
                    res.Add(hab)
                End If
                Dim idDisciplina = Db.I(r, "fk_disciplina")
                Dim disc = hab.Disciplinas.FirstOrDefault(Function(x) x.FK_Disciplina = idDisciplina)
                If disc Is Nothing Then
                    disc = New DisciplinaHabilitacaoVocacional With {.FK_Disciplina = idDisciplina, .NomeDisciplina = Db.Str(r, "disciplina"), .Ordem = Db.I(r, "ordem")}
                    hab.Disciplinas.Add(disc)
                End If
                disc.Modulos.Add(New ModuloHabilitacaoVocacional With {.FK_Ano = Db.I(r, "fk_ano"), .Ano = Db.Str(r, "ano"), .NomeModulo = Db.Str(r, "modulo"),
                                                                        .NotaModulo = If(IsDBNull(r("nota")), Nothing, CStr(r("nota"))), .DataNotaModulo = Db.DN(r, "data")})
            Next
            Return res
        End Function

    End Class

End Namespace

Namespace InovarServices

    ''' <summary>The evaluation of secondary and individual-curriculum (CEI) pupils.</summary>
    Partial Public Class AvaliacaoSecundario

        ''' <summary>The positive grades of the qualitative scale of the individual curriculum (tipoavaliacao of level CEI, active), by order.</summary>
        Public Shared Function GetNotasCEIPositivas() As List(Of DTOTipoAvaliacao)
            Return Db.Q("SELECT pk_tipoavaliacao, coalesce(valor, '') AS valor, coalesce(descricao, '') AS descricao, coalesce(ordem, 0) AS ordem FROM tipoavaliacao " &
                        "WHERE fk_nivelensino = @n AND coalesce(positiva, false) AND coalesce(activo, true) ORDER BY ordem, valor", "n", CInt(EnsinoBasico.NivelEnsino.CEI)) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOTipoAvaliacao With {.PK_TipoAvaliacao = Db.I(r, "pk_tipoavaliacao"), .Valor = Db.Str(r, "valor"),
                                                                                      .Descricao = Db.Str(r, "descricao"), .Activo = True, .Ordem = Db.I(r, "ordem"), .NotaPositiva = True}).ToList()
        End Function

    End Class

End Namespace
