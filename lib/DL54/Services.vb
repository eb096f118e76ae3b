Imports InovarMais.Core.Shared
Imports InovarServices.DALDTOs

Namespace InovarServices.DALDTOs

    ''' <summary>A student of a class: the enrolment, the name, the process number and the number in the class.</summary>
    Public Class DTOAlunoMatriculaSimples
        Public Property IdAluno As Integer
        Public Property IdMatricula As Integer
        Public Property Nome As String
        Public Property Processo As Integer
        ''' <summary>
        ''' NumeroOrdem is the first sort key of every class student query below; the name only
        ''' breaks ties.
        ''' </summary>
        Public Property NumeroOrdem As Integer
    End Class

End Namespace

Namespace DL54

    ''' <summary>The processes of DL 54/2018 (inclusive education): the active process of a student, its identification of needs and its measures.</summary>
    Public NotInheritable Class DL54_Service
        ''' <summary>
        ''' Only shared members exist, so the private constructor keeps the class from being
        ''' instantiated.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>Whether the student's process of that year marks DL 54 on diplomas and certificates; Nothing when the process does not say.</summary>
        Public Shared Function EstadoParaDiplomasCertificados(idAluno As Integer, anoLetivo As Integer) As Boolean?
            ' If a student has several active processes in the year, the highest id wins.
            ' GetIdProcessoAtivo uses the same filter and order, so both read the same process. A
            ' NULL column returns Nothing, which is kept apart from False.
            Dim r = Rows("SELECT diplomas_certificados FROM dl54_processo WHERE id_aluno = @a AND ano_letivo = @ano AND ativo ORDER BY id DESC LIMIT 1", "a", idAluno, "ano", anoLetivo).FirstOrDefault()
            If r Is Nothing OrElse IsDBNull(r(0)) Then Return Nothing
            Return CBool(r(0))
        End Function

        ''' <summary>The key of the student's active process of that year, 0 when there is none.</summary>
        Public Shared Function GetIdProcessoAtivo(idAluno As Integer, anoLetivo As Integer) As Integer
            ' 0 stands for "no active process"; a found row with a NULL id would also read as 0
            ' through Int.
            Dim r = Rows("SELECT id FROM dl54_processo WHERE id_aluno = @a AND ano_letivo = @ano AND ativo ORDER BY id DESC LIMIT 1", "a", idAluno, "ano", anoLetivo).FirstOrDefault()
            Return If(r Is Nothing, 0, Int(r, "id"))
        End Function

        ''' <summary>
        ''' The shared SELECT and joins for both measure queries end in a space, so each caller
        ''' appends its own WHERE. The aliases categoria and descricao_plural are the names Medida
        ''' reads.
        ''' </summary>
        Private Const SqlMedidas As String = "SELECT p.id_aluno, m.id_categoria, c.descricao AS categoria, c.descricao_plural, m.descricao, m.ordem, m.disciplinas " &
            "FROM dl54_medida m JOIN dl54_processo p ON p.id = m.id_processo JOIN dl54_categoria c ON c.id = m.id_categoria "

        ''' <summary>
        ''' Maps one SqlMedidas row. Null texts become "" and null numbers become 0 through Str and
        ''' Int.
        ''' </summary>
        Private Shared Function Medida(r As DataRow) As DL54_Medida
            Return New DL54_Medida With {.IdAluno = Int(r, "id_aluno"), .IdCategoria = Int(r, "id_categoria"), .Categoria = Str(r, "categoria"),
                .CategoriaPlural = Str(r, "descricao_plural"), .Descricao = Str(r, "descricao"), .Ordem = Int(r, "ordem"), .Disciplinas = Str(r, "disciplinas")}
        End Function

        ''' <summary>The decided measures of the students' active processes of that year.</summary>
        Public Shared Function GetMedidasAlunosDecididas(anoLetivo As Integer, idsAlunos As List(Of Integer)) As List(Of DL54_Medida)
            ' The ids go as one Integer array matched with = ANY, so a single query covers all
            ' students; an empty list matches no row and gives an empty list. Only active
            ' processes of that year and decided measures count.
            Return Rows(SqlMedidas & "WHERE p.ano_letivo = @ano AND p.ativo AND m.decidida AND p.id_aluno = ANY(@ids)", "ano", anoLetivo, "ids", idsAlunos.ToArray()).Select(AddressOf Medida).ToList()
        End Function

        ''' <summary>
        ''' The identification of needs of a process, with its measures (only the decided ones when
        ''' apenasDecididas); porDisciplina keeps the subjects of each measure, else they are left out.
        ''' Nothing when the process does not exist.
        ''' </summary>
        Public Shared Function GetDadosReportIdentificacaoNecessidades(idProcesso As Integer, porDisciplina As Boolean, apenasDecididas As Boolean) As DL54_IdentificacaoNecessidades
            ' Looks the process up by key alone, whatever its year or ativo flag.
            Dim p = Rows("SELECT p.id_aluno, p.nome_sinalizador, p.data_sinalizacao, p.fundamentacao, p.estrategias_dificuldades, p.id_matricula, p.id_escola, p.ano_aluno, p.nivel_ensino, p.nome_turma, p.aplicacao " &
                         "FROM dl54_processo p WHERE p.id = @p", "p", idProcesso).FirstOrDefault()
            If p Is Nothing Then Return Nothing
            Dim r As New DL54_IdentificacaoNecessidades With {.IdAluno = Int(p, "id_aluno"), .NomeSinalizador = Str(p, "nome_sinalizador"), .DataSinalizacao = Dat(p, "data_sinalizacao"),
                .Fundamentacao = Str(p, "fundamentacao"), .EstrategiasDificuldades = Str(p, "estrategias_dificuldades")}
            ' The class data is built only when id_matricula is set. Otherwise Turma stays
            ' Nothing, which EB209f.GetReport handles. A set enrolment with a NULL id_escola still
            ' yields IdEscola 0.
            If Not IsDBNull(p("id_matricula")) Then
                r.Turma = New DL54_TurmaProcesso With {.IdMatricula = Int(p, "id_matricula"), .IdEscola = Int(p, "id_escola"), .AnoAluno = Str(p, "ano_aluno"), .NivelEnsino = Str(p, "nivel_ensino"),
                    .DadosTurma = New DL54_DadosTurma With {.NomeTurmaComAno = Str(p, "nome_turma"), .Aplicacao = CType(Int(p, "aplicacao"), AppItem)}}
            End If
            ' (NOT @dec OR m.decidida) lets every measure pass when apenasDecididas is False and
            ' only decided ones when True. There is no ORDER BY, so callers needing an order sort
            ' the list themselves, as EB209f does.
            r.Medidas = Rows(SqlMedidas & "WHERE m.id_processo = @p AND (NOT @dec OR m.decidida)", "p", idProcesso, "dec", apenasDecididas).Select(AddressOf Medida).ToList()
            ' The subjects are cleared after loading, so Disciplinas becomes "" rather than
            ' Nothing.
            If Not porDisciplina Then r.Medidas.ForEach(Sub(m) m.Disciplinas = "")
            Return r
        End Function
    End Class

    ''' <summary>The students and subjects of a class, as the application (regular or professional) keeps them (tables dl54_aluno_turma, dl54_disciplina_turma, dl54_aluno_disciplina).</summary>
    Public NotInheritable Class DL54_Service_PorAplicacao
        Private Sub New()
        End Sub

        ''' <summary>
        ''' A shared mapper for the three class student queries, which select the same five columns.
        ''' </summary>
        Private Shared Function Aluno(r As DataRow) As DTOAlunoMatriculaSimples
            Return New DTOAlunoMatriculaSimples With {.IdAluno = Int(r, "id_aluno"), .IdMatricula = Int(r, "id_matricula"), .Nome = Str(r, "nome"), .Processo = Int(r, "processo"), .NumeroOrdem = Int(r, "numero_ordem")}
        End Function

        ''' <summary>
        ''' Built without offer shifts, so IdsOfertaTurnos stays an empty list for every subject
        ''' read here.
        ''' </summary>
        Private Shared Function Disciplina(r As DataRow) As DL54_DisciplinaComNome
            Return New DL54_DisciplinaComNome(Int(r, "id_disciplina"), Int(r, "id_grupo"), Int(r, "id_tipo"), Str(r, "nome_reduzido"), Str(r, "nome_extenso"))
        End Function

        Public Shared Function GetAlunosTurma(app As AppItem, idTurma As Integer) As List(Of DTOAlunoMatriculaSimples)
            Return Rows("SELECT id_aluno, id_matricula, nome, processo, numero_ordem FROM dl54_aluno_turma WHERE aplicacao = @app AND id_turma = @t ORDER BY numero_ordem, nome",
                        "app", CInt(app), "t", idTurma).Select(AddressOf Aluno).ToList()
        End Function

        ''' <summary>The students of the class enrolled in the subject.</summary>
        ''' <summary>The students of the class enrolled in the subject (in one of the offer shifts, when these are given).</summary>
        Public Shared Function GetAlunosTurmaDisciplina(app As AppItem, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, idsOfertaTurnos As List(Of Integer)) As List(Of DTOAlunoMatriculaSimples)
            ' A Nothing or empty shift list means no shift filter, not no students. For example,
            ' passing an empty list for turma 5 gives the same result as the five-argument
            ' overload.
            If idsOfertaTurnos Is Nothing OrElse idsOfertaTurnos.Count = 0 Then Return GetAlunosTurmaDisciplina(app, idTurma, idDisciplina, idGrupo, idTipo)
            ' EXISTS lists each student once, even when enrolled in the subject in several of the
            ' given shifts. The subject must match on id, group and kind together, as in IsEqual
            ' without semGrupo.
            Return Rows("SELECT a.id_aluno, a.id_matricula, a.nome, a.processo, a.numero_ordem FROM dl54_aluno_turma a " &
                        "WHERE a.aplicacao = @app AND a.id_turma = @t AND EXISTS (SELECT 1 FROM dl54_aluno_disciplina d WHERE d.aplicacao = a.aplicacao AND d.id_matricula = a.id_matricula " &
                        "AND d.id_disciplina = @d AND d.id_grupo = @g AND d.id_tipo = @k AND d.id_oferta_turno = ANY(@o)) ORDER BY a.numero_ordem, a.nome",
                        "app", CInt(app), "t", idTurma, "d", idDisciplina, "g", idGrupo, "k", idTipo, "o", idsOfertaTurnos.ToArray()).Select(AddressOf Aluno).ToList()
        End Function

        ''' <summary>
        ''' The same query without the shift condition; the overload above delegates here.
        ''' </summary>
        Public Shared Function GetAlunosTurmaDisciplina(app As AppItem, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As List(Of DTOAlunoMatriculaSimples)
            Return Rows("SELECT a.id_aluno, a.id_matricula, a.nome, a.processo, a.numero_ordem FROM dl54_aluno_turma a " &
                        "WHERE a.aplicacao = @app AND a.id_turma = @t AND EXISTS (SELECT 1 FROM dl54_aluno_disciplina d WHERE d.aplicacao = a.aplicacao AND d.id_matricula = a.id_matricula " &
                        "AND d.id_disciplina = @d AND d.id_grupo = @g AND d.id_tipo = @k) ORDER BY a.numero_ordem, a.nome",
                        "app", CInt(app), "t", idTurma, "d", idDisciplina, "g", idGrupo, "k", idTipo).Select(AddressOf Aluno).ToList()
        End Function

        Public Shared Function GetDisciplinasTurma(app As AppItem, idTurma As Integer) As List(Of DL54_DisciplinaComNome)
            ' Sorted by the class's own subject order, then by long name.
            Return Rows("SELECT id_disciplina, id_grupo, id_tipo, nome_reduzido, nome_extenso FROM dl54_disciplina_turma WHERE aplicacao = @app AND id_turma = @t ORDER BY ordem, nome_extenso",
                        "app", CInt(app), "t", idTurma).Select(AddressOf Disciplina).ToList()
        End Function

        ''' <summary>The subjects of an enrolment; apenasAvaliadas keeps only the subjects that are evaluated.</summary>
        Public Shared Function GetDisciplinasAlunoMatriculado(app As AppItem, idMatricula As Integer, apenasAvaliadas As Boolean) As List(Of DL54_DisciplinaComNome)
            ' (NOT @av OR avaliada) returns all the enrolment's subjects when apenasAvaliadas is
            ' False and only the evaluated ones when True.
            Return Rows("SELECT id_disciplina, id_grupo, id_tipo, nome_reduzido, nome_extenso FROM dl54_aluno_disciplina WHERE aplicacao = @app AND id_matricula = @m AND (NOT @av OR avaliada) ORDER BY ordem, nome_extenso",
                        "app", CInt(app), "m", idMatricula, "av", apenasAvaliadas).Select(AddressOf Disciplina).ToList()
        End Function
    End Class

    ''' <summary>The accommodations the students of a class have, by subject (table dl54_acomodacao_aluno).</summary>
    Public NotInheritable Class DL54_AcomodacoesAlunoService
        Private Sub New()
        End Sub

        ''' <summary>
        ''' filtro is SQL text placed after WHERE, so its @ names must match the names in nv. Each
        ''' row is one accommodation, student and subject; the loop folds them into one entry per
        ''' accommodation id and one subject entry per id, group and kind.
        ''' </summary>
        Private Shared Function Ler(filtro As String, ParamArray nv() As Object) As List(Of AcomodacoesAlunosDisciplinas)
            Dim r As New Dictionary(Of Integer, AcomodacoesAlunosDisciplinas)
            For Each x In Rows("SELECT ac.id, ac.descricao, ac.ordem, ac.nome_medida, ac.ordem_medida, c.id AS id_categoria, c.descricao AS categoria, c.descricao_plural, c.ordem AS ordem_categoria, " &
                               "aa.id_aluno, aa.id_disciplina, aa.id_grupo, aa.id_tipo FROM dl54_acomodacao_aluno aa JOIN dl54_acomodacao ac ON ac.id = aa.id_acomodacao " &
                               "JOIN dl54_categoria c ON c.id = ac.id_categoria WHERE " & filtro, nv)
                Dim a As AcomodacoesAlunosDisciplinas = Nothing
                ' The first row of an accommodation builds it with its measure and category; later
                ' rows of the same id only add subjects and students.
                If Not r.TryGetValue(Int(x, "id"), a) Then
                    a = New AcomodacoesAlunosDisciplinas With {.NomeMedida = Str(x, "nome_medida"), .OrdemMedida = Int(x, "ordem_medida"),
                        .Acomodacao = New DL54_Acomodacao With {.Id = Int(x, "id"), .Descricao = Str(x, "descricao"), .Ordem = Int(x, "ordem"),
                            .Categoria = New DL54_Categoria With {.Id = Int(x, "id_categoria"), .Descricao = Str(x, "categoria"), .DescricaoPlural = Str(x, "descricao_plural"), .Ordem = Int(x, "ordem_categoria")}}}
                    r(a.Acomodacao.Id) = a
                End If
                ' The subject is found by a linear search that requires the id, group and kind all
                ' to match.
                Dim d = a.DisciplinaAlunos.FirstOrDefault(Function(z) z.Id = Int(x, "id_disciplina") AndAlso z.IdGrupo = Int(x, "id_grupo") AndAlso z.IdTipo = Int(x, "id_tipo"))
                If d Is Nothing Then
                    d = New DL54_DisciplinaIdsAlunos With {.Id = Int(x, "id_disciplina"), .IdGrupo = Int(x, "id_grupo"), .IdTipo = Int(x, "id_tipo")}
                    a.DisciplinaAlunos.Add(d)
                End If
                ' This guard lists a student once per subject. Rows (ac 7, aluno 3, disc 10), (ac
                ' 7, aluno 4, disc 10) and (ac 7, aluno 3, disc 11) give accommodation 7 with 10 →
                ' {3, 4} and 11 → {3}.
                If Not d.IdsAlunos.Contains(Int(x, "id_aluno")) Then d.IdsAlunos.Add(Int(x, "id_aluno"))
            Next
            ' The dictionary's order is not used; DefaultOrder fixes the result order.
            Return AcomodacoesAlunosDisciplinas.DefaultOrder(r.Values)
        End Function

        Public Shared Function GetAcomodacoesTurma(app As AppItem, idTurma As Integer) As List(Of AcomodacoesAlunosDisciplinas)
            Return Ler("aa.aplicacao = @app AND aa.id_turma = @t", "app", CInt(app), "t", idTurma)
        End Function

        Public Shared Function GetAcomodacoesTurmaAlunoDisciplinas(app As AppItem, idTurma As Integer, idAluno As Integer) As List(Of AcomodacoesAlunosDisciplinas)
            ' The same folding restricted to one student, so each subject entry's IdsAlunos holds
            ' at most that student.
            Return Ler("aa.aplicacao = @app AND aa.id_turma = @t AND aa.id_aluno = @a", "app", CInt(app), "t", idTurma, "a", idAluno)
        End Function

        Public Shared Function GetAcomodacoesTurmaDisciplinaAluno(app As AppItem, idTurma As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer) As List(Of AcomodacoesAlunosDisciplinas)
            ' Restricted to one subject, so each accommodation has at most one subject entry.
            Return Ler("aa.aplicacao = @app AND aa.id_turma = @t AND aa.id_disciplina = @d AND aa.id_grupo = @g AND aa.id_tipo = @k",
                       "app", CInt(app), "t", idTurma, "d", idDisciplina, "g", idGrupo, "k", idTipo)
        End Function
    End Class

    ''' <summary>The evaluations of the measures' effectiveness (table dl54_avaliacao).</summary>
    Public NotInheritable Class DL54_AvaliacaoMedidasService
        Private Sub New()
        End Sub

        ''' <summary>Each subject of the student in the class with its evaluation at the moment.</summary>
        Public Shared Function GetAvaliacoesPorAluno(app As AppItem, idTurma As Integer, idAluno As Integer, idMomento As Integer) As List(Of DL54_AvaliacaoDisciplina)
            ' The moment is sent as a text parameter. An eficacia with no matching id, including a
            ' NULL read as 0, gives a Nothing EficaciaMedidas, so TemAvaliacao returns False.
            Return Rows("SELECT id_disciplina, id_grupo, id_tipo, eficacia, obs FROM dl54_avaliacao WHERE aplicacao = @app AND id_turma = @t AND id_aluno = @a AND id_momento = @m",
                        "app", CInt(app), "t", idTurma, "a", idAluno, "m", CStr(idMomento)).
                Select(Function(r) New DL54_AvaliacaoDisciplina With {
                    .Disciplina = New DL54_Disciplina With {.Id = Int(r, "id_disciplina"), .IdGrupo = Int(r, "id_grupo"), .IdTipo = Int(r, "id_tipo")},
                    .Avaliacao = New DL54_Avaliacao With {.EficaciaMedidas = DL54_AvaliacaoMedidas.FromId(Int(r, "eficacia")), .Obs = Str(r, "obs")}}).ToList()
        End Function
    End Class

    ''' <summary>The categories of the decided measures of students (table dl54_medida).</summary>
    Public NotInheritable Class DL54_EstatisticaService
        Private Sub New()
        End Sub

        ''' <summary>For each student with decided measures in that year, the categories with the measures of each.</summary>
        Public Shared Function GetAlunosCategoriaMedidas(anoLetivo As Integer, idsAlunos As List(Of Integer)) As List(Of DL54_AlunoCategoriasMedidas)
            Dim medidas = DL54_Service.GetMedidasAlunosDecididas(anoLetivo, idsAlunos)
            ' Groups by student, then by category. The names come from the group's first measure;
            ' they are the same for the whole group because the join is on the category key.
            ' Categories are sorted by key and measures by Ordem. Students with no decided
            ' measures get no entry.
            Return medidas.GroupBy(Function(m) m.IdAluno).Select(Function(g) New DL54_AlunoCategoriasMedidas With {
                .IdAluno = g.Key,
                .CategoriasMedidas = g.GroupBy(Function(m) m.IdCategoria).Select(Function(c) New DL54_Medida_Categoria With {
                    .Id = c.Key, .Descricao = c.First().Categoria, .DescricaoPlural = c.First().CategoriaPlural,
                    .Medidas = c.OrderBy(Function(m) m.Ordem).Select(Function(m) m.Descricao).ToList()}).OrderBy(Function(c) c.Id).ToList()}).ToList()
        End Function
    End Class

    ''' <summary>The signatures that reports print (table dl54_assinatura).</summary>
    Public NotInheritable Class DL54_ConfigService
        Private Sub New()
        End Sub

        ''' <summary>The signature of that year and management body; with none saved, the default office and no name.</summary>
        Public Shared Function AssinaturasGetForReports(anoLetivo As Integer, orgaoGestao As String, cargoPorOmissao As String) As DL54_Assinatura
            ' A Nothing management body is matched as an empty text.
            Dim r = Rows("SELECT cargo, nome FROM dl54_assinatura WHERE ano_letivo = @ano AND orgao_gestao = @o LIMIT 1", "ano", anoLetivo, "o", If(orgaoGestao, "")).FirstOrDefault()
            ' With no saved row, the default office is used and the name is left empty.
            If r Is Nothing Then Return New DL54_Assinatura With {.Cargo = cargoPorOmissao, .Nome = ""}
            ' A saved but empty or NULL office also falls back to the default, while the saved
            ' name is kept even when empty.
            Return New DL54_Assinatura With {.Cargo = If(Str(r, "cargo") = "", cargoPorOmissao, Str(r, "cargo")), .Nome = Str(r, "nome")}
        End Function
    End Class

End Namespace
