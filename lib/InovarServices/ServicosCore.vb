Imports InovarMais.Core.Shared
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataStructRegular
Imports InovarDal.DataAcessFactorys
Imports InovarServices.DALDTOs

Namespace InovarServices.GLOBAL_

    ''' <summary>The dates of the school years (table anolectivo of each application) and of the classes' years.</summary>
    Partial Public Class AnoLetivoService

        ''' <summary>First and last day of a school year or of a class's year.</summary>
        Partial Public Class DatasAnoLetivo
            Public Property AnoLetivo As Integer
            Public Property Inicio As Date
            Public Property Termo As Date
        End Class

        Private Shared Function LinhaAno(ano As Integer, profissional As Boolean) As DataRow
            Const sel As String = "SELECT ano, p1datainicio, p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1"
            Dim dt = If(profissional, InovarProfissionalDAL.DAL.DbProfissional.PQ(sel, "a", ano), Db.Q(sel, "a", ano))
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function

        Friend Shared Function AnoDaTurma(idTurma As Integer, app As AppItem) As Integer
            If DadosExtraTurmaFactory.EProfissional(app) Then Return InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
            Return Db.Int("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", idTurma)
        End Function

        ''' <summary>
        ''' The dates of a school year; for a class (idTurma above 0, its own year when anoLetivo is
        ''' 0): the span of its moments when it uses semesters, else the first and last dates of
        ''' its evaluation settings, each missing one taken from the school year.
        ''' </summary>
        Public Shared Function GetDatasAnoLectivo(anoLetivo As Integer, idTurma As Integer, app As AppItem) As DatasAnoLetivo
            Dim prof = DadosExtraTurmaFactory.EProfissional(app)
            If idTurma > 0 AndAlso anoLetivo = 0 Then anoLetivo = AnoDaTurma(idTurma, app)
            Dim r = LinhaAno(anoLetivo, prof)
            Dim res As New DatasAnoLetivo With {.AnoLetivo = anoLetivo}
            If r IsNot Nothing Then
                res.Inicio = Db.D(r, "p1datainicio")
                res.Termo = Db.D(r, "p3datafim")
            End If
            If idTurma > 0 Then
                If Semestres.MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma, app) Then
                    Dim ps = Semestres.MomentosAvaliacaoHelper.Principais(Semestres.MomentosAvaliacaoHelper.GetConfig(idTurma, app).Periodos)
                    If ps.Count > 0 Then
                        res.Inicio = ps.Min(Function(p) p.Inicio)
                        res.Termo = ps.Max(Function(p) p.Fim)
                        Return res
                    End If
                End If
                Dim ca = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacao)(idTurma)
                If ca IsNot Nothing Then
                    If ca.Inicio1P <> Date.MinValue Then res.Inicio = ca.Inicio1P
                    If ca.Fim3P <> Date.MinValue Then res.Termo = ca.Fim3P
                End If
            End If
            Return res
        End Function

        ''' <summary>The widest span of a school year: from the earliest to the latest date of the regular and professional years and of the year's organisations.</summary>
        Public Shared Function GetDatasAnoLectivoComDatasMaisAlargadas(anoLetivo As Integer) As DatasAnoLetivo
            Dim inicios As New List(Of Date), termos As New List(Of Date)
            For Each r In {LinhaAno(anoLetivo, False), LinhaAno(anoLetivo, True)}
                If r Is Nothing Then Continue For
                If Db.D(r, "p1datainicio") <> Date.MinValue Then inicios.Add(Db.D(r, "p1datainicio"))
                If Db.D(r, "p3datafim") <> Date.MinValue Then termos.Add(Db.D(r, "p3datafim"))
            Next
            Dim dt = Db.Q("SELECT min(p.inicio) AS inicio, max(p.fim) AS fim FROM organizacaoperiodo p JOIN organizacao o ON o.pk_organizacao = p.fk_organizacao WHERE o.anoletivo = @a", "a", anoLetivo)
            If dt.Rows.Count > 0 Then
                If Db.D(dt.Rows(0), "inicio") <> Date.MinValue Then inicios.Add(Db.D(dt.Rows(0), "inicio"))
                If Db.D(dt.Rows(0), "fim") <> Date.MinValue Then termos.Add(Db.D(dt.Rows(0), "fim"))
            End If
            Return New DatasAnoLetivo With {.AnoLetivo = anoLetivo,
                                            .Inicio = If(inicios.Count = 0, Date.MinValue, inicios.Min()),
                                            .Termo = If(termos.Count = 0, Date.MinValue, termos.Max())}
        End Function

        ''' <summary>The dates of the year given (none: the class's year, or for no class the active school year), as GetDatasAnoLectivo.</summary>
        Public Shared Function GetDatasAnoLectivoAtivo(idTurma As Integer, anoLetivo As Integer?, app As AppItem) As DatasAnoLetivo
            Dim ano = If(anoLetivo.HasValue, anoLetivo.Value, 0)
            If ano = 0 AndAlso idTurma <= 0 Then
                Const sel As String = "SELECT ano FROM anolectivo WHERE coalesce(activo, false) ORDER BY ano DESC LIMIT 1"
                ano = If(DadosExtraTurmaFactory.EProfissional(app), InovarProfissionalDAL.DAL.DbProfissional.PInt(sel), Db.Int(sel))
            End If
            Return GetDatasAnoLectivo(ano, idTurma, app)
        End Function

    End Class

    ''' <summary>The behaviour grades of the classes.</summary>
    Partial Public Class ComportamentoAlunoService

        ''' <summary>The behaviour settings that the class keeps in its extra data.</summary>
        Public Function GetConfigDadosExtraTurmaComportamento(app As AppItem, idTurma As Integer) As ConfigTurmaComportamento
            Dim c = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaComportamento)(idTurma)
            If c Is Nothing Then c = New ConfigTurmaComportamento()
            If c.Graus Is Nothing Then c.Graus = New List(Of ConfigTurmaComportamento.GrauComportamento)
            Return c
        End Function

    End Class

    ''' <summary>The bookings of the rooms (table reservasala).</summary>
    Partial Public Class GestorSalasService

        ''' <summary>The rooms booked on any day from the first date to the last (whole days).</summary>
        Public Shared Function DaPKSalasOcupadasEntreDatas(dataInicio As Date, dataTermo As Date) As List(Of Integer)
            Return Db.Ints("SELECT DISTINCT fk_sala FROM reservasala WHERE datainicio::date <= @f AND coalesce(datatermo, datainicio)::date >= @i ORDER BY fk_sala",
                           "i", dataInicio.Date, "f", dataTermo.Date)
        End Function

    End Class

    ''' <summary>The moment of the year that a meeting's minutes belong to (table atamomento).</summary>
    Partial Public Class AtasMomentoService

        ''' <summary>The moment linked to the minutes of the kind given in the application; Nothing when none is.</summary>
        Public Shared Function GetMomento(app As AppItem, idAta As Integer, tipo As Atas.TipoAta) As OrganizacaoPeriodo
            Dim idMomento = Db.Int("SELECT fk_organizacaoperiodo FROM atamomento WHERE fk_ata = @a AND tipo = @t AND aplicacao = @ap",
                                   "a", idAta, "t", CInt(tipo), "ap", If(DadosExtraTurmaFactory.EProfissional(app), CInt(AppItem.Profissional), CInt(AppItem.EnsinoBasico)))
            If idMomento = 0 Then Return Nothing
            Return OrganizacaoFactory.GetPeriodoById(idMomento)
        End Function

    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Escola.Agrupamento.DTO

    Partial Public Class ConfiguracaoAnoLectivo
        ''' <summary>The name of the school of the group (the same as Nome).</summary>
        Public Property NomeEscola As String
            Get
                Return Nome
            End Get
            Set(value As String)
                Nome = value
            End Set
        End Property
    End Class

End Namespace

Namespace InovarServices.GLOBAL_.Profissional

    ''' <summary>Teachers of the professional courses.</summary>
    Partial Public Class ProfissionalProfessoresService

        ''' <summary>
        ''' The professional teachers of a school, by key: those who teach classes of the school
        ''' year when apenasAtivosNaTurma, otherwise every active teacher.
        ''' </summary>
        Public Function getListaProfessores(anoLectivo As Integer, idEscola As Integer, apenasAtivosNaTurma As Boolean) As Dictionary(Of Integer, String)
            Dim dc As New Dictionary(Of Integer, String)
            Dim dt As DataTable
            If apenasAtivosNaTurma Then
                dt = InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT DISTINCT p.pk_professor, p.nome FROM professorsumario ps JOIN turma t ON t.pk_turma = ps.fk_turma " &
                                                       "JOIN professor p ON p.pk_professor = ps.fk_professor WHERE t.anolectivo = @a ORDER BY p.nome", "a", anoLectivo)
            Else
                dt = InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT p.pk_professor, p.nome FROM professor p WHERE (p.fk_escola = @e OR p.fk_escola IS NULL) AND coalesce(p.activo, true) ORDER BY p.nome", "e", idEscola)
            End If
            For Each r As DataRow In dt.Rows
                dc(Db.I(r, "pk_professor")) = Db.Str(r, "nome")
            Next
            Return dc
        End Function

    End Class

    Partial Public Class ProfisionalService

        ''' <summary>The tax numbers of the schools that run in a business context (table escolacontextoempresarial).</summary>
        Public Shared Function ListaNIFsEscolasContextoEmpresarial() As IEnumerable(Of String)
            Return Db.Q("SELECT nif FROM escolacontextoempresarial WHERE nif IS NOT NULL ORDER BY nif").Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "nif").Trim()).ToList()
        End Function

    End Class

    Partial Public Class ProfissionalTurmaService

        ''' <summary>The students enrolled in a professional class (enrolments not cancelled or transferred), by name.</summary>
        Public Shared Function GetAlunosTurmaMatriculados(idTurma As Integer) As List(Of DTOAlunosDaDisciplinaDoProfessor)
            Return InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT m.pk_matricula, m.fk_aluno, coalesce(i.numeroprocesso, 0) AS numeroprocesso, coalesce(i.nome, '') AS nome FROM matricula m " &
                                                     "LEFT JOIN identaluno i ON i.pk_identaluno = m.fk_aluno WHERE m.fk_turma = @t " &
                                                     "AND coalesce(m.fk_situacaomatricula, 1) NOT IN (5, 6, 8, 9) ORDER BY 4", "t", idTurma) _
                .Rows.Cast(Of DataRow)().Select(Function(r) New DTOAlunosDaDisciplinaDoProfessor With {
                    .FK_Matricula = Db.I(r, "pk_matricula"), .FK_Aluno = Db.I(r, "fk_aluno"), .Processo = Db.I(r, "numeroprocesso"), .NomeAluno = Db.Str(r, "nome")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.PeriodosConfiguraveis

    ''' <summary>The organisations of the school years (tables organizacao and organizacaoperiodo) that the classes follow.</summary>
    Partial Public Class PeriodosLetivosConfiguraveisService

        Private Shared Function ComPeriodos(o As Organizacao, incluiIntercalares As Boolean) As Organizacao
            If o Is Nothing Then Return Nothing
            o.Periodos = If(incluiIntercalares, OrganizacaoFactory.GetPeriodoByIdOrganizacao(o.Id), OrganizacaoFactory.GetPeriodosSemIntercalares(o.Id))
            Return o
        End Function

        ''' <summary>The organisations of the year that the classes may use, with their moments (intercalar ones too when asked).</summary>
        Public Shared Function GetDisponiveisByAnoLetivo(anoLetivo As Integer, incluiIntercalares As Boolean) As List(Of Organizacao)
            Return OrganizacaoFactory.GetDisponiveisByAnoLetivo(anoLetivo).Select(Function(o) ComPeriodos(o, incluiIntercalares)).ToList()
        End Function

        ''' <summary>An organisation with its moments (intercalar ones too when asked); Nothing when it does not exist.</summary>
        Public Shared Function GetById(idOrganizacao As Integer, incluiIntercalares As Boolean) As Organizacao
            Return ComPeriodos(OrganizacaoFactory.GetById(idOrganizacao), incluiIntercalares)
        End Function

        ''' <summary>The organisations that the regular classes of the year (of the grade given; all grades for 0) follow.</summary>
        Public Shared Function GetIdsOrganizacaoEmUsoNasTurmas(anoLetivo As Integer, idAno As Integer) As List(Of Integer)
            Dim turmas = Db.Ints("SELECT pk_turma FROM turma WHERE anolectivo = @a AND (@n = 0 OR fk_ano = @n)", "a", anoLetivo, "n", idAno)
            Return Semestres.MomentosAvaliacaoHelper.GetIdsOrganizacoesDistintas(turmas, AppItem.EnsinoBasico)
        End Function

        ''' <summary>
        ''' Makes the organisation of the classic periods of a school year agree with the year: it is
        ''' created when missing, and its three periods take the year's dates and active period.
        ''' </summary>
        Public Shared Sub RecuperaMomentos(anoLetivo As Integer)
            Dim dt = Db.Q("SELECT p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim, coalesce(periodoactivo, 1) AS periodoactivo FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLetivo)
            If dt.Rows.Count = 0 Then Return
            Dim r = dt.Rows(0)
            Dim tipo = CInt(Organizacao.TipoOrganizacao.Periodos)
            Dim idOrg = OrganizacaoFactory.GetIdByAnoLetivoETipo(anoLetivo, Organizacao.TipoOrganizacao.Periodos)
            If idOrg = 0 Then
                idOrg = Db.Int("INSERT INTO organizacao (anoletivo, tipo, designacao, disponivel) VALUES (@a, @t, @d, true) RETURNING pk_organizacao",
                               "a", anoLetivo, "t", tipo, "d", "Períodos")
            End If
            For p As Integer = 1 To 3
                Dim ini = Db.DN(r, "p" & p & "datainicio"), fim = Db.DN(r, "p" & p & "datafim")
                Dim ativo = Db.I(r, "periodoactivo") = p
                Dim n = Db.X("UPDATE organizacaoperiodo SET inicio = @i, fim = @f, ativo = @at WHERE fk_organizacao = @o AND periodoclassico = @p AND NOT intercalar",
                             "i", ini, "f", fim, "at", ativo, "o", idOrg, "p", p)
                If n = 0 Then
                    Db.X("INSERT INTO organizacaoperiodo (fk_organizacao, designacao, designacaocurta, designacaoextensaintercalarcurta, inicio, fim, temdatafim, intercalar, ativo, periodoclassico) " &
                         "VALUES (@o, @d, @dc, @d, @i, @f, true, false, @at, @p)",
                         "o", idOrg, "d", p & "º Período", "dc", p & "P", "i", ini, "f", fim, "at", ativo, "p", p)
                End If
            Next
        End Sub

    End Class

End Namespace

Namespace InovarServices

    ''' <summary>Groups of subjects that the user names for the statistics prints (tables grupodisciplinas, grupodisciplinasdisciplina).</summary>
    Partial Public Class ConfigGruposDisciplinas

        ''' <summary>A named group of subjects (by name).</summary>
        Partial Public Class Grupo
            Public Property Nome As String = ""
            Public Property Disciplinas As New List(Of String)
        End Class

        ''' <summary>The names of the subjects offered to the classes of the school year.</summary>
        Public Shared Function GetDisciplnas(anoLetivo As Integer) As List(Of String)
            Return Db.Q("SELECT DISTINCT coalesce(nullif(d.nomeextenso, ''), d.nome) AS nome FROM ofertacurricular oc JOIN turma t ON t.pk_turma = oc.fk_turma " &
                        "JOIN matrizcurricular mc ON mc.pk_matrizcurricular = oc.fk_matrizcurricular JOIN disciplina d ON d.pk_disciplina = mc.fk_disciplina " &
                        "WHERE t.anolectivo = @a AND coalesce(nullif(d.nomeextenso, ''), d.nome) IS NOT NULL", "a", anoLetivo) _
                .Rows.Cast(Of DataRow)().Select(Function(r) Db.Str(r, "nome")).ToList()
        End Function

        ''' <summary>The saved groups with their subjects, by name.</summary>
        Public Function GetGrupos() As List(Of Grupo)
            Dim grupos = Db.Q("SELECT nome FROM grupodisciplinas ORDER BY nome").Rows.Cast(Of DataRow)().Select(Function(r) New Grupo With {.Nome = Db.Str(r, "nome")}).ToList()
            Dim porNome = grupos.ToDictionary(Function(g) g.Nome)
            For Each r As DataRow In Db.Q("SELECT nomegrupo, disciplina FROM grupodisciplinasdisciplina ORDER BY nomegrupo, ordem").Rows
                Dim g As Grupo = Nothing
                If porNome.TryGetValue(Db.Str(r, "nomegrupo"), g) Then g.Disciplinas.Add(Db.Str(r, "disciplina"))
            Next
            Return grupos
        End Function

        ''' <summary>Replaces the saved groups by the ones given.</summary>
        Public Sub SaveGrupos(grupos As List(Of Grupo))
            Db.X("DELETE FROM grupodisciplinasdisciplina")
            Db.X("DELETE FROM grupodisciplinas")
            For Each g In If(grupos, New List(Of Grupo)).Where(Function(x) x IsNot Nothing AndAlso Not String.IsNullOrWhiteSpace(x.Nome)).GroupBy(Function(x) x.Nome).Select(Function(x) x.Last())
                Db.X("INSERT INTO grupodisciplinas (nome) VALUES (@n)", "n", g.Nome)
                Dim ordem = 0
                For Each disc In If(g.Disciplinas, New List(Of String)).Distinct()
                    ordem += 1
                    Db.X("INSERT INTO grupodisciplinasdisciplina (nomegrupo, disciplina, ordem) VALUES (@n, @d, @o)", "n", g.Nome, "d", disc, "o", ordem)
                Next
            Next
        End Sub

    End Class

End Namespace

Namespace InovarServices.StudentsBox

    ''' <summary>One line of the statistics of a subject of a class (basic education): students, positive and negative grades.</summary>
    Partial Public Class LinhaQuadroEstatisticaDiscipline
        Public Property Year As String = ""
        Public Property Classe As String = ""
        Public Property Discipline As String = ""
        Public Property NumAlunos As Integer
        Public Property NumPositives As Integer
        Public Property NumNegatives As Integer
        Public Property PerPositives As Double
        Public Property PercNegatives As Double
    End Class

    ''' <summary>One line of the statistics of a subject of a class (secondary education).</summary>
    Partial Public Class LinhaQuadroEstatisticaDisciplinaSecundario
        Public Property Year As String = ""
        Public Property Classe As String = ""
        Public Property Discipline As String = ""
        Public Property NumAlunos As Integer
        Public Property NumPositives As Integer
        Public Property NumNegatives As Integer
        Public Property PerPositives As Double
        Public Property PerNegatives As Double
    End Class

End Namespace

Namespace InovarServices.InovarProfij

    ''' <summary>The classes of the PROFIJ courses (table turmaprofij).</summary>
    Partial Public Class TurmasService

        ''' <summary>The PROFIJ classes of a kind in the school year, by name.</summary>
        Public Function GetListOfTurmas(tipo As Integer, anoLectivo As Integer) As List(Of DTOTurmas)
            Return Db.Q("SELECT pk_turmaprofij, coalesce(designacao, '') AS designacao, anolectivo FROM turmaprofij WHERE tipo = @t AND anolectivo = @a ORDER BY designacao",
                        "t", tipo, "a", anoLectivo).Rows.Cast(Of DataRow)().Select(Function(r) New DTOTurmas With {
                            .PK_Turma = Db.I(r, "pk_turmaprofij"), .NomeTurma = Db.Str(r, "designacao"), .AnoLectivo = Db.I(r, "anolectivo")}).ToList()
        End Function

    End Class

End Namespace

Namespace InovarServices.DALDTOs

    Partial Public Class DTOTurmas
        Public Sub New()
        End Sub

        Public Sub New(pkTurma As Integer, nomeTurma As String)
            Me.PK_Turma = pkTurma
            Me.NomeTurma = nomeTurma
        End Sub
    End Class

    Partial Public Class DTOCodigoPostal
        Public Sub New()
        End Sub

        Public Sub New(cp3 As String, cp4 As String, localidade As String)
            Me.CP3 = cp3
            Me.CP4 = cp4
            Me.Localidade = localidade
        End Sub
    End Class

    ''' <summary>The visibility of a report button in a menu.</summary>
    Partial Public Class DTOBotaImpressaoVisibilidade
        Public Property Visivel As Boolean
        Public Property Cod_Menu As Integer
        Public Property FullName As String = ""

        Public Sub New()
        End Sub

        Public Sub New(visivel As Boolean, codMenu As Integer, fullName As String)
            Me.Visivel = visivel
            Me.Cod_Menu = codMenu
            Me.FullName = fullName
        End Sub
    End Class

    Partial Public Class DtoEpocas
        Public Property PK_Epoca As Integer
        Public Property Descricao As String = ""
        ''' <summary>The start date of the season.</summary>
        Public Property Data As Date
        Public Property DataTermo As Date?
        ''' <summary>True for the active season.</summary>
        Public Property Estado As Boolean
    End Class

End Namespace
