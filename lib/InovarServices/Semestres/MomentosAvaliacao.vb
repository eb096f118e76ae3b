Imports InovarMais.Core.Shared
Imports InovarDal.IdentOrmModel
Imports InovarDal.DataStructRegular
Imports InovarDal.DataAcessFactorys

Namespace InovarServices.Semestres

    ''' <summary>
    ''' The evaluation moments of a class, whether it follows an organisation of the school year
    ''' (semesters, terms, ...: its ConfigTurmaAvaliacaoSemestres in the class's extra data) or the
    ''' three classic periods (the dates of its ConfigTurmaAvaliacao, else of its school year).
    ''' </summary>
    Partial Public Class MomentosAvaliacaoHelper

        ''' <summary>True when the school (of a professional class: any school of the program) uses semesters in the class's school year.</summary>
        Public Shared Function VerificaTurmaUsaSemestres(pkTurma As Integer, app As AppItem) As Boolean
            If Not DadosExtraTurmaFactory.EProfissional(app) Then Return VerificaTurmaUsaSemestres(pkTurma)
            Dim ano = InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", pkTurma)
            Return Db.Int("SELECT count(*) FROM escola WHERE coalesce(usasemestres, false) AND (anoinicialsemestres IS NULL OR anoinicialsemestres <= @a)", "a", ano) > 0
        End Function

        ''' <summary>The class's organisation of the year, with its periods (read from the organisation when the class keeps none).</summary>
        Public Shared Function GetConfig(idTurma As Integer, app As AppItem) As ConfigTurmaAvaliacaoSemestres
            Dim cfg = DadosExtraTurmaFactory.GetService(app).Get(Of ConfigTurmaAvaliacaoSemestres)(idTurma)
            If cfg Is Nothing Then cfg = New ConfigTurmaAvaliacaoSemestres()
            If cfg.Periodos Is Nothing Then cfg.Periodos = New List(Of OrganizacaoPeriodo)
            If cfg.ConfigExtra Is Nothing Then cfg.ConfigExtra = New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
            If cfg.IsOrganizacaoValida() AndAlso cfg.Periodos.Count = 0 Then cfg.Periodos = OrganizacaoFactory.GetPeriodoByIdOrganizacao(cfg.IdOrganizacao)
            Return cfg
        End Function

        ''' <summary>The class's organisation when the class uses semesters and has one; otherwise Nothing.</summary>
        Public Shared Function GetConfigSeUsaSemestres(idTurma As Integer, app As AppItem) As ConfigTurmaAvaliacaoSemestres
            If Not VerificaTurmaUsaSemestres(idTurma, app) Then Return Nothing
            Dim cfg = GetConfig(idTurma, app)
            If Not cfg.IsOrganizacaoValida() OrElse cfg.Periodos.Count = 0 Then Return Nothing
            Return cfg
        End Function

        ''' <summary>The moments that are not intercalar, by start date.</summary>
        Friend Shared Function Principais(periodos As IEnumerable(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
            Return If(periodos, New List(Of OrganizacaoPeriodo)).Where(Function(p) p IsNot Nothing AndAlso Not p.Intercalar).OrderBy(Function(p) p.Inicio).ThenBy(Function(p) p.Id).ToList()
        End Function

        ''' <summary>First start and last end of the class's moments; the dates of its school year when it has no organisation.</summary>
        Public Shared Function GetInicioFimTurma(app As AppItem, idTurma As Integer) As Tuple(Of Date, Date)
            Dim cfg = GetConfig(idTurma, app)
            Dim ps = Principais(cfg.Periodos)
            If ps.Count > 0 Then Return Tuple.Create(ps.Min(Function(p) p.Inicio), ps.Max(Function(p) p.Fim))
            Dim d = GLOBAL_.AnoLetivoService.GetDatasAnoLectivo(0, idTurma, app)
            Return Tuple.Create(d.Inicio, d.Termo)
        End Function

        ''' <summary>
        ''' From the start of the active moment to the end of the moment after it (the active
        ''' moment's own end when it is the last).
        ''' </summary>
        Public Shared Function GetInicioMomentoAtivoFimProximo(momentoAtivo As OrganizacaoPeriodo, periodos As List(Of OrganizacaoPeriodo)) As Tuple(Of Date, Date)
            Dim ps = Principais(periodos)
            If momentoAtivo Is Nothing Then
                If ps.Count = 0 Then Return Tuple.Create(Date.MinValue, Date.MinValue)
                momentoAtivo = ps.First()
            End If
            Dim idx = ps.FindIndex(Function(p) p.Id = momentoAtivo.Id)
            Dim proximo = If(idx >= 0 AndAlso idx + 1 < ps.Count, ps(idx + 1), Nothing)
            Return Tuple.Create(momentoAtivo.Inicio, If(proximo Is Nothing, momentoAtivo.Fim, proximo.Fim))
        End Function

        Public Shared Function GetInicioMomentoAtivoFimProximo(idTurma As Integer, app As AppItem) As Tuple(Of Date, Date)
            Dim cfg = GetConfig(idTurma, app)
            Return GetInicioMomentoAtivoFimProximo(GetMomentoAtivo(cfg), cfg.Periodos)
        End Function

        ''' <summary>
        ''' The active moment of an organisation as the class holds it: the one marked active in the
        ''' organisation, else the one that holds today, else the last that has started.
        ''' </summary>
        Friend Shared Function GetMomentoAtivo(cfg As ConfigTurmaAvaliacaoSemestres) As OrganizacaoPeriodo
            If cfg Is Nothing Then Return Nothing
            Dim ps = Principais(cfg.Periodos)
            If ps.Count = 0 Then Return Nothing
            Dim ativo = ps.FirstOrDefault(Function(p) p.Ativo)
            If ativo Is Nothing AndAlso cfg.IdOrganizacao > 0 Then
                Dim idAtivo = OrganizacaoFactory.GetIdPeriodoAtivo(cfg.IdOrganizacao)
                ativo = ps.FirstOrDefault(Function(p) p.Id = idAtivo)
            End If
            If ativo Is Nothing Then ativo = GetPeriodoFromData(cfg, Date.Today)
            If ativo Is Nothing Then ativo = ps.LastOrDefault(Function(p) p.Inicio <= Date.Today)
            Return If(ativo, ps.First())
        End Function

        ''' <summary>The distinct organisations (ids above 0) of the classes given.</summary>
        Public Shared Function GetIdsOrganizacoesDistintas(idsTurmas As List(Of Integer), app As AppItem) As List(Of Integer)
            Dim lookup As New DadosExtraTurmaLookup(If(idsTurmas, New List(Of Integer)).Select(Function(t) Tuple.Create(app, t)))
            Return If(idsTurmas, New List(Of Integer)).Select(Function(t) lookup.Get(Of ConfigTurmaAvaliacaoSemestres)(app, t)) _
                .Where(Function(c) c IsNot Nothing AndAlso c.IsOrganizacaoValida()).Select(Function(c) c.IdOrganizacao).Distinct().ToList()
        End Function

        ''' <summary>The type of the class's organisation; Periodo (the classic periods) when it uses none.</summary>
        Public Shared Function GetTipoOrganizacao(app As AppItem, idTurma As Integer) As Organizacao.TipoOrganizacao
            Dim cfg = GetConfigSeUsaSemestres(idTurma, app)
            If cfg Is Nothing Then Return Organizacao.TipoOrganizacao.Periodo
            Dim org = OrganizacaoFactory.GetById(cfg.IdOrganizacao)
            Return If(org Is Nothing, Organizacao.TipoOrganizacao.Periodo, org.Tipo)
        End Function

        ''' <summary>
        ''' The moment of a regular class that stands for a classic period (1, 2, 3): the one whose
        ''' PeriodoClassico is that period, else the one at that position; Nothing when the class
        ''' does not use semesters.
        ''' </summary>
        Public Shared Function GetPeriodoFromClassicoSeUsaSemestres(idTurma As Integer, periodoClassico As Integer) As OrganizacaoPeriodo
            Dim cfg = GetConfigSeUsaSemestres(idTurma, AppItem.EnsinoBasico)
            If cfg Is Nothing Then Return Nothing
            Dim ps = Principais(cfg.Periodos)
            Dim p = ps.FirstOrDefault(Function(x) x.PeriodoClassico = periodoClassico)
            If p Is Nothing AndAlso periodoClassico >= 1 AndAlso periodoClassico <= ps.Count Then p = ps(periodoClassico - 1)
            Return p
        End Function

        ''' <summary>The moment (not intercalar) of the organisation that holds the date; Nothing when none does.</summary>
        Public Shared Function GetPeriodoFromData(config As ConfigTurmaAvaliacaoSemestres, data As Date) As OrganizacaoPeriodo
            If config Is Nothing Then Return Nothing
            Dim dia = data.Date
            Return Principais(config.Periodos).FirstOrDefault(Function(p) p.Inicio.Date <= dia AndAlso (Not p.TemDataFim OrElse p.Fim = Date.MinValue OrElse dia <= p.Fim.Date))
        End Function

    End Class

    ''' <summary>The moments of one class, built once, and what the menus and the checks ask of them.</summary>
    Partial Public Class MomentosDeAvaliacaoHelper

        ''' <summary>A set of moments with the class's extra settings of them.</summary>
        Partial Public Class Momento
            Public Property momentos As New List(Of OrganizacaoPeriodo)
            Public Property configExtra As New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
        End Class

        ''' <summary>The class's moments with the active one, and whether they are semesters.</summary>
        Partial Public Class MomentoWithAtivo
            Inherits Momento

            Public Property MomentoAtivo As OrganizacaoPeriodo
            Public Property IsSemestres As Boolean
            Public Property UsaPropostas As Boolean

            ''' <summary>The class's moments (its organisation, or the classic periods of the year with periodoAtivo active).</summary>
            Public Shared Function CreateFromSemestresOrClassica(idTurma As Integer, app As AppItem, anoLetivo As Integer, periodoAtivo As Integer) As MomentoWithAtivo
                Dim h As New MomentosDeAvaliacaoHelper(idTurma, app, True, periodoAtivo, anoLetivo)
                Dim cfg = h.configSemestre
                Return New MomentoWithAtivo With {
                    .momentos = If(cfg Is Nothing, New List(Of OrganizacaoPeriodo), cfg.Periodos),
                    .configExtra = If(cfg Is Nothing, New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos), cfg.ConfigExtra),
                    .MomentoAtivo = h.GetMomentoAtivo(),
                    .IsSemestres = h.TurmaUsaSemestres,
                    .UsaPropostas = h.UsaPropostas()}
            End Function

            ''' <summary>The three classic periods with the dates given (ids and classic period 1, 2, 3).</summary>
            Public Shared Function GetMomentosFromPeriodosClassicos(inicioP1 As Date, fimP1 As Date, inicioP2 As Date, fimP2 As Date, inicioP3 As Date, fimP3 As Date) As List(Of OrganizacaoPeriodo)
                Dim l = GetMomentosFromPeriodosClassicosSimples(New List(Of Integer) From {1, 2, 3}, False)
                l(0).Inicio = inicioP1 : l(0).Fim = fimP1
                l(1).Inicio = inicioP2 : l(1).Fim = fimP2
                l(2).Inicio = inicioP3 : l(2).Fim = fimP3
                Return l
            End Function

            ''' <summary>The classic periods given, without dates; as their intercalar moments when intercalar.</summary>
            Public Shared Function GetMomentosFromPeriodosClassicosSimples(periodos As List(Of Integer), intercalar As Boolean) As List(Of OrganizacaoPeriodo)
                Return If(periodos, New List(Of Integer)).Select(Function(p) New OrganizacaoPeriodo With {
                    .Id = p,
                    .IdOrganizacaoPeriodoBase = If(intercalar, p, 0),
                    .PeriodoClassico = p,
                    .Intercalar = intercalar,
                    .TemDataFim = True,
                    .Designacao = If(intercalar, "Intercalar do " & p & "º Período", p & "º Período"),
                    .DesignacaoCurta = p & "P" & If(intercalar, "I", ""),
                    .DesignacaoExtensaIntercalarCurta = If(intercalar, p & "º Período (Intercalar)", p & "º Período")}).ToList()
            End Function
        End Class

        Private ReadOnly _idTurma As Integer
        Private ReadOnly _app As AppItem
        Private ReadOnly _periodoAtivoRegular As Integer

        ''' <summary>True when the class follows an organisation of the year (semesters, ...).</summary>
        Public Property TurmaUsaSemestres As Boolean
        ''' <summary>True when the class has moments (its organisation, or the classic periods when they are made).</summary>
        Public Property HasConfig As Boolean
        ''' <summary>The class's moments and their settings.</summary>
        Public Property configSemestre As ConfigTurmaAvaliacaoSemestres

        Public Sub New(idTurma As Integer)
            Me.New(idTurma, AppItem.EnsinoBasico, True, 0, 0)
        End Sub

        Public Sub New(idTurma As Integer, periodoAtivoRegular As Integer)
            Me.New(idTurma, AppItem.EnsinoBasico, True, periodoAtivoRegular, 0)
        End Sub

        Public Sub New(idTurma As Integer, app As AppItem)
            Me.New(idTurma, app, True, 0, 0)
        End Sub

        Public Sub New(idTurma As Integer, app As AppItem, criaClassicaSeNaoSemestres As Boolean, periodoAtivoRegular As Integer)
            Me.New(idTurma, app, criaClassicaSeNaoSemestres, periodoAtivoRegular, 0)
        End Sub

        Private Sub New(idTurma As Integer, app As AppItem, criaClassicaSeNaoSemestres As Boolean, periodoAtivoRegular As Integer, anoLetivo As Integer)
            _idTurma = idTurma
            _app = app
            TurmaUsaSemestres = MomentosAvaliacaoHelper.VerificaTurmaUsaSemestres(idTurma, app)
            If TurmaUsaSemestres Then
                configSemestre = MomentosAvaliacaoHelper.GetConfig(idTurma, app)
                HasConfig = configSemestre.IsOrganizacaoValida() AndAlso configSemestre.Periodos.Count > 0
            ElseIf criaClassicaSeNaoSemestres Then
                Dim anoTurma = AnoDaTurma()
                If anoLetivo = 0 Then anoLetivo = anoTurma
                _periodoAtivoRegular = If(periodoAtivoRegular > 0, periodoAtivoRegular, PeriodoAtivoDoAno(anoLetivo))
                configSemestre = ConfigClassica(anoLetivo)
                HasConfig = configSemestre.Periodos.Count > 0
            End If
        End Sub

        Private Function AnoDaTurma() As Integer
            If DadosExtraTurmaFactory.EProfissional(_app) Then Return InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", _idTurma)
            Return Db.Int("SELECT anolectivo FROM turma WHERE pk_turma = @t", "t", _idTurma)
        End Function

        Private Function PeriodoAtivoDoAno(anoLetivo As Integer) As Integer
            Dim p As Integer
            If DadosExtraTurmaFactory.EProfissional(_app) Then
                p = InovarProfissionalDAL.DAL.DbProfissional.PInt("SELECT periodoactivo FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLetivo)
            Else
                p = Db.Int("SELECT periodoactivo FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLetivo)
            End If
            Return If(p < 1 OrElse p > 3, 1, p)
        End Function

        ''' <summary>
        ''' The three classic periods with the dates of the class's evaluation settings (each date
        ''' missing there taken from the school year), its intercalar moments where it has their
        ''' dates, and its locks.
        ''' </summary>
        Private Function ConfigClassica(anoLetivo As Integer) As ConfigTurmaAvaliacaoSemestres
            Dim ca = DadosExtraTurmaFactory.GetService(_app).Get(Of ConfigTurmaAvaliacao)(_idTurma)
            If ca Is Nothing Then ca = New ConfigTurmaAvaliacao()
            Dim dt = If(DadosExtraTurmaFactory.EProfissional(_app),
                        InovarProfissionalDAL.DAL.DbProfissional.PQ("SELECT p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLetivo),
                        Db.Q("SELECT p1datainicio, p1datafim, p2datainicio, p2datafim, p3datainicio, p3datafim FROM anolectivo WHERE ano = @a ORDER BY pk_anolectivo LIMIT 1", "a", anoLetivo))
            Dim r = If(dt.Rows.Count > 0, dt.Rows(0), Nothing)
            Dim ou = Function(d As Date, col As String) If(d <> Date.MinValue OrElse r Is Nothing, d, Db.D(r, col))
            Dim ps = MomentoWithAtivo.GetMomentosFromPeriodosClassicos(ou(ca.Inicio1P, "p1datainicio"), ou(ca.Fim1P, "p1datafim"), ou(ca.Inicio2P, "p2datainicio"),
                                                                       ou(ca.Fim2P, "p2datafim"), ou(ca.Inicio3P, "p3datainicio"), ou(ca.Fim3P, "p3datafim"))
            For Each p In ps
                p.Ativo = (p.Id = _periodoAtivoRegular)
            Next
            Dim intercalares = {ca.Intercalar1P, ca.Intercalar2P, ca.Intercalar3P}
            Dim cfg As New ConfigTurmaAvaliacaoSemestres With {.IdOrganizacao = 0, .Periodos = New List(Of OrganizacaoPeriodo)(ps)}
            For i As Integer = 0 To 2
                If intercalares(i) <> Date.MinValue Then
                    Dim m = MomentoWithAtivo.GetMomentosFromPeriodosClassicosSimples(New List(Of Integer) From {i + 1}, True).First()
                    m.Id = -(i + 1)
                    m.Inicio = ps(i).Inicio
                    m.Fim = intercalares(i)
                    cfg.Periodos.Add(m)
                End If
            Next
            Dim bloq = {ca.Bloquear1P, ca.Bloquear2P, ca.Bloquear3P}
            Dim bloqSint = {ca.BloquearSinteses1P, ca.BloquearSinteses2P, ca.BloquearSinteses3P}
            Dim bloqI = {ca.Bloquear1PIntercalar, ca.Bloquear2PIntercalar, ca.Bloquear3PIntercalar}
            Dim bloqSintI = {ca.BloquearSinteses1PIntercalar, ca.BloquearSinteses2PIntercalar, ca.BloquearSinteses3PIntercalar}
            For i As Integer = 0 To 2
                cfg.ConfigExtra.Add(New ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos With {.IdPeriodo = i + 1, .Bloquear = bloq(i), .BloquearSinteses = bloqSint(i)})
                cfg.ConfigExtra.Add(New ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos With {.IdPeriodo = -(i + 1), .Bloquear = bloqI(i), .BloquearSinteses = bloqSintI(i)})
            Next
            Return cfg
        End Function

        Private ReadOnly Property Periodos As List(Of OrganizacaoPeriodo)
            Get
                If configSemestre Is Nothing OrElse configSemestre.Periodos Is Nothing Then Return New List(Of OrganizacaoPeriodo)
                Return configSemestre.Periodos
            End Get
        End Property

        Private ReadOnly Property Extra As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
            Get
                If configSemestre Is Nothing OrElse configSemestre.ConfigExtra Is Nothing Then Return New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
                Return configSemestre.ConfigExtra
            End Get
        End Property

        ''' <summary>True when the class's evaluation settings use grade proposals.</summary>
        Public Function UsaPropostas() As Boolean
            Dim ca = DadosExtraTurmaFactory.GetService(_app).Get(Of ConfigTurmaAvaliacao)(_idTurma)
            Return ca IsNot Nothing AndAlso ca.UsaProposta
        End Function

        Public Function GetIdOrganizacao() As Integer
            Return If(configSemestre Is Nothing, 0, configSemestre.IdOrganizacao)
        End Function

        Public Function GetMomentoAtivo() As OrganizacaoPeriodo
            If configSemestre Is Nothing Then Return Nothing
            If Not TurmaUsaSemestres Then
                Return MomentosAvaliacaoHelper.Principais(Periodos).FirstOrDefault(Function(p) p.Id = _periodoAtivoRegular)
            End If
            Return MomentosAvaliacaoHelper.GetMomentoAtivo(configSemestre)
        End Function

        Public Function GetInicio() As Date
            Dim ps = MomentosAvaliacaoHelper.Principais(Periodos)
            Return If(ps.Count = 0, Date.MinValue, ps.Min(Function(p) p.Inicio))
        End Function

        Public Function GetFim() As Date
            Dim ps = MomentosAvaliacaoHelper.Principais(Periodos)
            Return If(ps.Count = 0, Date.MinValue, ps.Max(Function(p) p.Fim))
        End Function

        Private Function NovoMomento(l As IEnumerable(Of OrganizacaoPeriodo)) As Momento
            Return New Momento With {.momentos = l.ToList(), .configExtra = Extra}
        End Function

        ''' <summary>The first three moments (not intercalar) of the year.</summary>
        Public Function Get3MomentosParaMenu() As Momento
            Return NovoMomento(MomentosAvaliacaoHelper.Principais(Periodos).Take(3))
        End Function

        ''' <summary>The intercalar moments of the first three moments, up to the active one given (all three when Nothing).</summary>
        Public Function Get3MomentosIntercalarParaMenu(ativo As OrganizacaoPeriodo) As Momento
            Dim bases = MomentosAvaliacaoHelper.Principais(Periodos).Take(3).Where(Function(p) ativo Is Nothing OrElse p.Inicio <= ativo.Inicio).ToList()
            Return NovoMomento(bases.SelectMany(Function(b) MomentosIntercalaresSorter(b.Id, Periodos)))
        End Function

        Public Function GetAllMomentosParaMenu() As Momento
            Return NovoMomento(MomentosAvaliacaoHelper.Principais(Periodos))
        End Function

        Public Function GetAllMomentosIntercalarParaMenu() As Momento
            Return NovoMomento(MomentosIntercalaresSorter(Periodos))
        End Function

        ''' <summary>Every moment, each one preceded by its intercalar moments.</summary>
        Public Function GetAllMomentosEIntercalaresParaMenu() As Momento
            Dim l As New List(Of OrganizacaoPeriodo)
            For Each p In MomentosAvaliacaoHelper.Principais(Periodos)
                l.AddRange(MomentosIntercalaresSorter(p.Id, Periodos))
                l.Add(p)
            Next
            Return NovoMomento(l)
        End Function

        Public Function GetConfigExtra() As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
            Return Extra
        End Function

        Public Function GetConfigExtra(idPeriodo As Integer) As ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
            Return Extra.Find(Function(x) x.IdPeriodo = idPeriodo)
        End Function

        ''' <summary>The intercalar moments of one moment, by start date.</summary>
        Public Shared Function MomentosIntercalaresSorter(idPeriodo As Integer, periodos As List(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
            Return If(periodos, New List(Of OrganizacaoPeriodo)).Where(Function(p) p IsNot Nothing AndAlso p.Intercalar AndAlso p.IdOrganizacaoPeriodoBase = idPeriodo) _
                .OrderBy(Function(p) p.Inicio).ThenBy(Function(p) p.Fim).ThenBy(Function(p) p.Id).ToList()
        End Function

        ''' <summary>All the intercalar moments, in the order of their base moments, then by start date.</summary>
        Public Shared Function MomentosIntercalaresSorter(periodos As List(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
            Dim ps = If(periodos, New List(Of OrganizacaoPeriodo))
            Dim bases = MomentosAvaliacaoHelper.Principais(ps)
            Dim ordemBase = Function(p As OrganizacaoPeriodo)
                                Dim i = bases.FindIndex(Function(b) b.Id = p.IdOrganizacaoPeriodoBase)
                                Return If(i < 0, Integer.MaxValue, i)
                            End Function
            Return ps.Where(Function(p) p IsNot Nothing AndAlso p.Intercalar).OrderBy(ordemBase).ThenBy(Function(p) p.Inicio).ThenBy(Function(p) p.Id).ToList()
        End Function

        ''' <summary>From the start of the first moment to the start of the moment after idMaxPeriodo.</summary>
        Public Function GetDatasMinMaxInicioProximoPeriodo(idMaxPeriodo As Integer) As Tuple(Of Date, Date)
            Dim primeiro = GetPrimeiroMomento()
            Return GetDatasMinMaxInicioProximoPeriodo(Periodos, If(primeiro Is Nothing, 0, primeiro.Id), idMaxPeriodo)
        End Function

        ''' <summary>
        ''' From the start of idMinPeriodo to the start of the moment that follows idMaxPeriodo (the
        ''' end of idMaxPeriodo when it is the last). A 0 id stands for the first or the last moment.
        ''' </summary>
        Public Shared Function GetDatasMinMaxInicioProximoPeriodo(periodos As IEnumerable(Of OrganizacaoPeriodo), idMinPeriodo As Integer, idMaxPeriodo As Integer) As Tuple(Of Date, Date)
            Dim ps = MomentosAvaliacaoHelper.Principais(periodos)
            If ps.Count = 0 Then Return Tuple.Create(Date.MinValue, Date.MinValue)
            Dim pMin = If(ps.FirstOrDefault(Function(p) p.Id = idMinPeriodo), ps.First())
            Dim iMax = ps.FindIndex(Function(p) p.Id = idMaxPeriodo)
            If iMax < 0 Then iMax = ps.Count - 1
            Dim fim = If(iMax + 1 < ps.Count, ps(iMax + 1).Inicio, ps(iMax).Fim)
            Return Tuple.Create(pMin.Inicio, fim)
        End Function

        ''' <summary>From the start of idMinPeriodo to the end of idMaxPeriodo (a 0 id: the first or the last moment).</summary>
        Public Shared Function GetDatasMinMax(periodos As IEnumerable(Of OrganizacaoPeriodo), idMinPeriodo As Integer, idMaxPeriodo As Integer) As Tuple(Of Date, Date)
            Dim todos = If(periodos, New List(Of OrganizacaoPeriodo)).Where(Function(p) p IsNot Nothing).ToList()
            Dim ps = MomentosAvaliacaoHelper.Principais(todos)
            If todos.Count = 0 Then Return Tuple.Create(Date.MinValue, Date.MinValue)
            Dim pMin = If(todos.FirstOrDefault(Function(p) p.Id = idMinPeriodo), If(ps.FirstOrDefault(), todos.First()))
            Dim pMax = If(todos.FirstOrDefault(Function(p) p.Id = idMaxPeriodo), If(ps.LastOrDefault(), todos.Last()))
            Return Tuple.Create(pMin.Inicio, pMax.Fim)
        End Function

        ''' <summary>The position (from 1) of the moment, or of its base moment when intercalar, among the moments of the year; 0 when it is not one.</summary>
        Public Function GetNumOrdemParaCriterios(idMomento As Integer) As Integer
            Dim m = Periodos.FirstOrDefault(Function(p) p.Id = idMomento)
            If m Is Nothing Then Return 0
            Dim idBase = If(m.Intercalar, m.IdOrganizacaoPeriodoBase, m.Id)
            Return MomentosAvaliacaoHelper.Principais(Periodos).FindIndex(Function(p) p.Id = idBase) + 1
        End Function

        Public Function GetPrimeiroMomento() As OrganizacaoPeriodo
            Return MomentosAvaliacaoHelper.Principais(Periodos).FirstOrDefault()
        End Function

        Public Function IsMomentoAtivo(m As OrganizacaoPeriodo) As Boolean
            If m Is Nothing Then Return False
            Dim ativo = GetMomentoAtivo()
            Return ativo IsNot Nothing AndAlso ativo.Id = m.Id
        End Function

        ''' <summary>Position of a moment (intercalar: of its base) among the moments; -1 when unknown.</summary>
        Private Function Posicao(idPeriodo As Integer) As Integer
            Dim m = Periodos.FirstOrDefault(Function(p) p.Id = idPeriodo)
            If m Is Nothing Then Return -1
            Return MomentosAvaliacaoHelper.Principais(Periodos).FindIndex(Function(p) p.Id = If(m.Intercalar, m.IdOrganizacaoPeriodoBase, m.Id))
        End Function

        ''' <summary>A moment after the active one has not opened yet.</summary>
        Private Function DepoisDoAtivo(periodo As Integer, periodoAtivo As Integer) As Boolean
            Dim p = Posicao(periodo), a = Posicao(periodoAtivo)
            Return p >= 0 AndAlso a >= 0 AndAlso p > a
        End Function

        ''' <summary>The syntheses of a moment are locked by the class's settings, or because the moment comes after the active one.</summary>
        Public Function SintesesBloqueadas(periodo As Integer, periodoAtivo As Integer) As Boolean
            Dim c = GetConfigExtra(periodo)
            Return (c IsNot Nothing AndAlso c.BloquearSinteses) OrElse DepoisDoAtivo(periodo, periodoAtivo)
        End Function

        ''' <summary>The evaluations of a moment are locked by the class's settings (or their proposal date has passed), or because the moment comes after the active one.</summary>
        Public Function AvaliacoesBloqueadas(periodo As Integer, periodoAtivo As Integer) As Boolean
            Dim c = GetConfigExtra(periodo)
            If c IsNot Nothing AndAlso (c.Bloquear OrElse (c.BloquearPropostasData.HasValue AndAlso c.BloquearPropostasData.Value <= Now)) Then Return True
            Return DepoisDoAtivo(periodo, periodoAtivo)
        End Function

    End Class

End Namespace
