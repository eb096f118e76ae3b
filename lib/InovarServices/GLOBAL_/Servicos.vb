Imports InovarServices.DALDTOs

Namespace InovarServices.GLOBAL_

    ''' <summary>Schools and the schools of their group (agrupamento).</summary>
    Partial Public Class EscolaService

        ''' <summary>True when the school code is that of a private school (table escolaprivada).</summary>
        Public Function VerificaEscolaPrivada(codigoEscola As String) As Boolean
            ' A blank code returns False without touching the database.
            If String.IsNullOrWhiteSpace(codigoEscola) Then Return False
            ' The trimmed code must match exactly. Because of count > 0, duplicate rows still give
            ' True.
            Return Db.Int("SELECT count(*) FROM escolaprivada WHERE codigoescola = @c", "c", codigoEscola.Trim()) > 0
        End Function

        ''' <summary>The schools of the group of a school (table escolaagrupamento); only the active ones when apenasActivas.</summary>
        Public Function DaListaEscolaAgrupamento(idEscola As Integer, apenasActivas As Boolean) As List(Of Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo)
            ' When apenasActivas is false, NOT @a is true and inactive schools are listed too,
            ' ordered by name.
            Return Db.Q("SELECT pk_escolaagrupamento, nome, codigo, activa FROM escolaagrupamento WHERE fk_escola = @e AND (NOT @a OR activa) ORDER BY nome", "e", idEscola, "a", apenasActivas) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo With {
                    .Pk_EscolaAgrupamento = Db.I(r, "pk_escolaagrupamento"),
                    .Nome = Db.Str(r, "nome"),
                    .Codigo = Db.Str(r, "codigo"),
                    .Activa = Db.B(r, "activa")}).ToList()
        End Function

    End Class

    ''' <summary>Sign-in with Google accounts: whether the school uses it (table googlesignin).</summary>
    Public NotInheritable Class GoogleSignInService
        ''' <summary>
        ''' The private constructor blocks instances, so callers use only the shared GetOptions.
        ''' </summary>
        Private Sub New()
        End Sub

        Partial Public Class Options
            Public Property Ativo As Boolean
            ''' <summary>
            ''' The default of "" keeps ClientId non-null when the table has no row.
            ''' </summary>
            Public Property ClientId As String = ""
        End Class

        ''' <summary>
        ''' At most one row of googlesignin is read. With no row the result has Ativo False and
        ''' ClientId "". The query has LIMIT 1 and no ORDER BY, so with several rows it names no
        ''' particular one.
        ''' </summary>
        Public Shared Function GetOptions() As Options
            Dim op As New Options
            Dim dt = Db.Q("SELECT ativo, clientid FROM googlesignin LIMIT 1")
            If dt.Rows.Count > 0 Then
                op.Ativo = Db.B(dt.Rows(0), "ativo")
                op.ClientId = Db.Str(dt.Rows(0), "clientid")
            End If
            Return op
        End Function
    End Class

    ''' <summary>Classes seen across the applications.</summary>
    Partial Public Class TurmaService

        ''' <summary>The names of the class director and of the secretary of a class; Nothing when the class does not exist.</summary>
        Public Shared Function GetProfessorDTSecretarioByIdTurma(profissional As Boolean, idTurma As Integer) As DTODiretorTurmaSecretario
            ' The LEFT JOINs keep the class row when it has no director or secretary, and the
            ' missing names become ''.
            Dim dt = Db.Q("SELECT coalesce(dt.nome, '') AS dtnome, coalesce(se.nome, '') AS secnome FROM turma t " &
                          "LEFT JOIN professor dt ON dt.pk_professor = t.fk_professordirectorturma LEFT JOIN professor se ON se.pk_professor = t.fk_secretario " &
                          "WHERE t.pk_turma = @t", "t", idTurma)
            ' Nothing means no turma row has this key. A class without staff still returns a DTO
            ' with empty names.
            If dt.Rows.Count = 0 Then Return Nothing
            Return New DTODiretorTurmaSecretario With {.diretorTurmaNome = Db.Str(dt.Rows(0), "dtnome"), .secretarioNome = Db.Str(dt.Rows(0), "secnome")}
        End Function

        ''' <summary>
        ''' The classes of the school year that a user may choose, with the professional classes of the
        ''' professional school year (none for 0): all of them for a user who is no teacher, otherwise
        ''' those the teacher is linked to or directs.
        ''' </summary>
        Public Function DaListaTurmasParaUtilizador(idEscola As Integer, anoLectivo As Integer, anoLectivoProfissional As Integer, idUtilizador As Integer,
                                                    idProfessor As Integer, incluiRegulares As Boolean, p7 As Boolean, p8 As Boolean, p9 As Boolean, p10 As Boolean,
                                                    anoCurricular123 As Boolean, Optional incluirEFA As Boolean = False, Optional dataInicio As Date = Nothing, Optional dataFim As Date = Nothing,
                                                    Optional p15 As Boolean = False, Optional p16 As Boolean = False, Optional p17 As Boolean = False, Optional incluirRecorrente As Boolean = False) As List(Of DTOTurmas)
            ' The professor is looked up from the user's link only when no professor key was
            ' passed, so an explicit idProfessor wins.
            If idProfessor = 0 AndAlso idUtilizador <> 0 Then
                idProfessor = Db.Int("SELECT fk_professor FROM ligacaoutilizadorprofessor WHERE fk_utilizador = @u", "u", idUtilizador)
            End If
            ' Regular classes are added first and professional ones after them. Each part keeps
            ' its own ordering, and no duplicates are removed.
            Dim result As New List(Of DTOTurmas)
            If incluiRegulares Then
                ' @p = 0 switches off the teacher filter, so every class of the school and year is
                ' returned. Otherwise a teacher sees classes they direct, whose course they
                ' direct, or where ligacaoprofessorturma links them.
                result.AddRange(Db.Q(EnsinoBasico.TurmaService.SelectTurmas &
                                     "WHERE t.fk_escola = @e AND t.anolectivo = @a AND (@p = 0 OR t.fk_professordirectorturma = @p OR t.fk_directorcurso = @p " &
                                     "OR EXISTS (SELECT 1 FROM ligacaoprofessorturma l WHERE l.fk_turma = t.pk_turma AND l.fk_professor = @p)) ORDER BY t.fk_ano, t.designacao",
                                     "e", idEscola, "a", anoLectivo, "p", idProfessor).Rows.Cast(Of DataRow)().Select(AddressOf EnsinoBasico.TurmaService.ToDTO))
            End If
            ' The professional classes of their own school year (0 leaves them out), under the professional level.
            If anoLectivoProfissional <> 0 Then
                ' This query uses the professional school year. A class with no school is included
                ' and shown under @e through coalesce. Columns are renamed (designacao AS nome,
                ' nomeano, nomeescola) before being passed to the same ToDTO. With @c true and
                ' ordem 3 the label is "3.º Ano". The teacher link runs professorofertaturno →
                ' ofertaturno → ofertacurricular → turma.
                result.AddRange(Db.Q("SELECT t.pk_turma, t.designacao AS nome, coalesce(t.fk_ano, 0) AS fk_ano, t.anolectivo, coalesce(t.fk_escola, @e) AS fk_escola, " &
                                     "CASE WHEN @c AND a.ordem IS NOT NULL THEN a.ordem || '.º Ano' ELSE coalesce(a.descricao, '') END AS nomeano, coalesce(e.nomeescola, '') AS nomeescola " &
                                     "FROM profissional.turma t LEFT JOIN anocurricular a ON a.pk_anocurricular = t.fk_ano LEFT JOIN escola e ON e.pk_escola = coalesce(t.fk_escola, @e) " &
                                     "WHERE (t.fk_escola = @e OR t.fk_escola IS NULL) AND t.anolectivo = @a AND (@p = 0 OR t.fk_professordirectorturma = @p OR t.fk_professordirectorcurso = @p " &
                                     "OR EXISTS (SELECT 1 FROM profissional.professorofertaturno po JOIN profissional.ofertaturno ot ON ot.pk_ofertaturno = po.fk_ofertaturno " &
                                     "JOIN profissional.ofertacurricular oc ON oc.pk_ofertacurricular = ot.fk_ofertacurricular WHERE oc.fk_turma = t.pk_turma AND po.fk_professor = @p)) " &
                                     "ORDER BY a.ordem, t.designacao", "e", idEscola, "a", anoLectivoProfissional, "p", idProfessor, "c", anoCurricular123).Rows.Cast(Of DataRow)().
                                     Select(Function(r)
                                                ' The shared mapper is reused; the three fields
                                                ' below then mark the class as professional whatever
                                                ' it set.
                                                Dim t = EnsinoBasico.TurmaService.ToDTO(r)
                                                t.FK_NivelEnsino = EnsinoBasico.NivelEnsino.EnsinoProfissional
                                                t.AppItem_ = InovarMais.Core.Shared.AppItem.Profissional
                                                t.ModalidadeEnsino_ = ModalidadeDeEnsino.Profissional
                                                Return t
                                            End Function))
            End If
            ' The list is empty when incluiRegulares is false and anoLectivoProfissional is 0.
            Return result
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Escola.Agrupamento.DTO

    Partial Public Class ConfiguracaoAnoLectivo
        ''' <summary>
        ''' DaListaEscolaAgrupamento fills these fields from one escolaagrupamento row.
        ''' </summary>
        Public Property Pk_EscolaAgrupamento As Integer
        Public Property Nome As String
        Public Property Codigo As String
        Public Property Activa As Boolean
    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Politicas

    ''' <summary>The school's policies (privacy, use) the users must accept (table politica).</summary>
    Partial Public Class PoliticasController

        Partial Public Class Politica
            Public Property Id As Integer
            Public Property Titulo As String
            Public Property Texto As String
            Public Property Versao As Integer
            Public Property Obrigatoria As Boolean
        End Class

        Partial Public Class Politicas
            ''' <summary>
            ''' Lista starts as an empty list, so it is never Nothing even when no policy is loaded.
            ''' </summary>
            Public Property Lista As New List(Of Politica)
        End Class

        ''' <summary>The current version of each active policy.</summary>
        Public Function LoadAndGetPoliticas() As Politicas
            Dim p As New Politicas
            ' DISTINCT ON (titulo) keeps the first row of each title. Ordering by versao DESC
            ' makes that the highest version: active versions 1 and 2 of one title give version 2.
            ' Inactive rows are dropped first, so if the newest version is inactive, the highest
            ' active one is kept.
            For Each r As DataRow In Db.Q("SELECT DISTINCT ON (titulo) pk_politica, titulo, texto, versao, obrigatoria FROM politica WHERE activa ORDER BY titulo, versao DESC").Rows
                p.Lista.Add(New Politica With {.Id = Db.I(r, "pk_politica"), .Titulo = Db.Str(r, "titulo"), .Texto = Db.Str(r, "texto"), .Versao = Db.I(r, "versao"), .Obrigatoria = Db.B(r, "obrigatoria")})
            Next
            ' With no active policy, Lista is empty.
            Return p
        End Function

    End Class

End Namespace
