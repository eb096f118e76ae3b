' Gives screens one per-class entry point to evaluation moments (the periods a class is graded in)
' by wrapping an InovarServices.Semestres.MomentosDeAvaliacaoHelper built by each constructor and
' forwarding nearly every call to it. Results of the service's own Momento types are turned into
' the local nested Momento and MomentoWithAtivo types by copying property references, so their
' lists are shared with the service objects rather than duplicated. The shared helpers on
' MomentoWithAtivo and the sorter and date methods need no instance. The date-range overloads that
' read configSemestre need it set on the wrapped helper first.
Imports InovarDal.DataStructRegular
Imports InovarDal.IdentOrmModel
Imports InovarServices
Imports InovarMais.Core.Shared
Imports InovarMais.Dal.Business
Imports EnsinoBasico.InovarAlunos.Dal.Business.DisciplinaDAO
Imports EnsinoBasico.InovarAlunos.Dal.Business.PeriodoAvaliacaoDAO
Imports InovarServices.Semestres
Imports Gizmox.WebGUI.Forms

Public Class MomentosDeAvaliacaoHelper
    ''' <summary>
    ''' Wrapped service helper. Each of the four constructors assigns it, so it is set for the
    ''' lifetime of an instance, and configSemestre and HasConfig are stored on it rather than here.
    ''' </summary>
    Private _helper As Semestres.MomentosDeAvaliacaoHelper

    ''' <summary>
    ''' A list of periods plus per-period extra settings. The constructor starts both lists empty so
    ''' callers can add to them at once, though either property can later be replaced, including
    ''' with Nothing.
    ''' </summary>
    Public Class Momento
        Public Sub New()
            Me.momentos = New List(Of OrganizacaoPeriodo)
            Me.configExtra = New List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
        End Sub
        Public Property momentos As List(Of OrganizacaoPeriodo)
        Public Property configExtra As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
        ''' <summary>
        ''' Returns the first extra setting whose IdPeriodo equals idPeriodo. When nothing matches,
        ''' List.Find gives the type's default, and the null-conditional call also yields no entry
        ''' when configExtra is Nothing instead of throwing.
        ''' </summary>
        Public Function GetConfigExtraPeriodo(ByVal idPeriodo As Integer) As Global.InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
            Return Me.configExtra?.Find(Function(x As Global.InovarDal.DataStructRegular.ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos) x.IdPeriodo = idPeriodo)
        End Function
    End Class

    ''' <summary>
    ''' Extends Momento with the currently active period and two flags taken from the service
    ''' result.
    ''' </summary>
    Public Class MomentoWithAtivo
        Inherits Momento
        Public Property MomentoAtivo As OrganizacaoPeriodo
        Public Property IsSemestres As Boolean
        Public Property UsaPropostas As Boolean

        ''' <summary>
        ''' Uses the session's school year as a whole number. For example, with Inteiro equal to
        ''' 2023, this is the same as calling the three-argument overload with anoLetivo 2023.
        ''' </summary>
        Shared Function CreateFromSemestresOrClassica(ByVal idTurma As Integer, ByVal app As AppItem) As MomentoWithAtivo
            Dim sw = SessionHelper.GetFromSession()
            Return CreateFromSemestresOrClassica(idTurma, app, sw.AnoLectivo.Inteiro)
        End Function
        ''' <summary>
        ''' Even with an explicit anoLetivo, this still reads AnoLectivo.Periodo from the session
        ''' and passes it to the service, so a session must exist here too.
        ''' </summary>
        Shared Function CreateFromSemestresOrClassica(ByVal idTurma As Integer, ByVal app As AppItem, ByVal anoLetivo As Integer) As MomentoWithAtivo
            Return FromServices(Semestres.MomentosDeAvaliacaoHelper.MomentoWithAtivo.CreateFromSemestresOrClassica(idTurma, app, anoLetivo, SessionHelper.GetFromSession().AnoLectivo.Periodo))
        End Function

        ''' <summary>
        ''' Builds the period list for the three classic terms straight from their start and end
        ''' dates, through the service.
        ''' </summary>
        Shared Function GetMomentosFromPeriodosClassicos(ByVal inicioP1 As Date, ByVal fimP1 As Date, ByVal inicioP2 As Date, ByVal fimP2 As Date, ByVal inicioP3 As Date, ByVal fimP3 As Date) As List(Of OrganizacaoPeriodo)
            Return Semestres.MomentosDeAvaliacaoHelper.MomentoWithAtivo.GetMomentosFromPeriodosClassicos(inicioP1, fimP1, inicioP2, fimP2, inicioP3, fimP3)
        End Function
        ''' <summary>
        ''' Same as the two-argument overload with intercalar False, so no intermediate moments are
        ''' asked for.
        ''' </summary>
        Shared Function GetMomentosFromPeriodosClassicosSimples(ByVal periodos As List(Of Integer)) As List(Of OrganizacaoPeriodo)
            Return GetMomentosFromPeriodosClassicosSimples(periodos, False)
        End Function
        Shared Function GetMomentosFromPeriodosClassicosSimples(ByVal periodos As List(Of Integer), ByVal intercalar As Boolean) As List(Of OrganizacaoPeriodo)
            Return Semestres.MomentosDeAvaliacaoHelper.MomentoWithAtivo.GetMomentosFromPeriodosClassicosSimples(periodos, intercalar)
        End Function
        ''' <summary>
        ''' Copies the five properties one by one. The two lists are assigned by reference, so
        ''' changes made through either object are seen by the other.
        ''' </summary>
        Private Shared Function FromServices(ByVal source As Semestres.MomentosDeAvaliacaoHelper.MomentoWithAtivo) As MomentoWithAtivo
            Return New MomentoWithAtivo() With {
                .configExtra = source.configExtra,
                .IsSemestres = source.IsSemestres,
                .MomentoAtivo = source.MomentoAtivo,
                .momentos = source.momentos,
                .UsaPropostas = source.UsaPropostas
            }
        End Function
    End Class
    ''' <summary>
    ''' The four constructors differ only in which service constructor they call. Every one needs
    ''' the class id, and the last passes 0 as the service's fourth argument.
    ''' </summary>
    Sub New(ByVal idTurma As Integer)
        _helper = New Semestres.MomentosDeAvaliacaoHelper(idTurma)
    End Sub
    Sub New(ByVal idTurma As Integer, ByVal periodoAtivoRegular As Integer)
        _helper = New Semestres.MomentosDeAvaliacaoHelper(idTurma, periodoAtivoRegular)
    End Sub
    Sub New(ByVal idTurma As Integer, ByVal app As AppItem)
        _helper = New Semestres.MomentosDeAvaliacaoHelper(idTurma, app)
    End Sub
    Sub New(ByVal idTurma As Integer, ByVal app As AppItem, ByVal criaClassicaSeNaoSemestres As Boolean)
        _helper = New Semestres.MomentosDeAvaliacaoHelper(idTurma, app, criaClassicaSeNaoSemestres, 0)
    End Sub
    ''' <summary>
    ''' Reads the helper's TurmaUsaSemestres flag, which tells whether this class is organised in
    ''' semesters.
    ''' </summary>
    Public Function IsSemestres() As Boolean
        Return _helper.TurmaUsaSemestres
    End Function

    Public Function UsaPropostas() As Boolean
        Return _helper.UsaPropostas()
    End Function
    Public Function GetIdOrganizacao() As Integer
        Return _helper.GetIdOrganizacao()
    End Function
    Public Function GetMomentoAtivo() As OrganizacaoPeriodo
        Return _helper.GetMomentoAtivo()
    End Function

    Public Function GetInicio() As Date
        Return _helper.GetInicio()
    End Function

    Public Function GetFim() As Date
        Return _helper.GetFim()
    End Function

    ''' <summary>
    ''' The menu methods below all convert through MomentoFromServices, so only momentos and
    ''' configExtra survive. Any active moment or flags on the service result are dropped.
    ''' </summary>
    Public Function Get3MomentosParaMenu() As Momento
        Return MomentoFromServices(_helper.Get3MomentosParaMenu())
    End Function
    ''' <summary>
    ''' ativo is handed to the service as the active period around which the intermediate moments
    ''' are picked.
    ''' </summary>
    Public Function Get3MomentosIntercalarParaMenu(ByVal ativo As OrganizacaoPeriodo) As Momento
        Return MomentoFromServices(_helper.Get3MomentosIntercalarParaMenu(ativo))
    End Function
    Public Function GetAllMomentosParaMenu() As Momento
        Return MomentoFromServices(_helper.GetAllMomentosParaMenu())
    End Function
    Public Function GetAllMomentosIntercalarParaMenu() As Momento
        Return MomentoFromServices(_helper.GetAllMomentosIntercalarParaMenu())
    End Function

    Public Function GetAllMomentosEIntercalaresParaMenu() As Momento
        Return MomentoFromServices(_helper.GetAllMomentosEIntercalaresParaMenu())
    End Function
    Public Function GetConfigExtra() As List(Of ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos)
        Return _helper.GetConfigExtra()
    End Function
    Public Function GetConfigExtra(ByVal idPeriodo As Integer) As ConfigTurmaAvaliacaoSemestres.ConfigComplementarPeriodos
        Return _helper.GetConfigExtra(idPeriodo)
    End Function

    ''' <summary>
    ''' Both sorter overloads are stateless pass-throughs to the service, and the first also takes
    ''' the period id to sort around.
    ''' </summary>
    Public Shared Function MomentosIntercalaresSorter(ByVal idPeriodo As Integer, ByVal periodos As List(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
        Return Semestres.MomentosDeAvaliacaoHelper.MomentosIntercalaresSorter(idPeriodo, periodos)
    End Function
    Public Shared Function MomentosIntercalaresSorter(ByVal periodos As List(Of OrganizacaoPeriodo)) As List(Of OrganizacaoPeriodo)
        Return Semestres.MomentosDeAvaliacaoHelper.MomentosIntercalaresSorter(periodos)
    End Function

    ''' <summary>
    ''' Uses the helper's active moment as the starting point, then takes the same path as the
    ''' explicit overload.
    ''' </summary>
    Public Function GetInicioMomentoAtivoFimProximo() As Tuple(Of Date, Date)
        Return GetInicioMomentoAtivoFimProximo(GetMomentoAtivo())
    End Function
    ''' <summary>
    ''' Takes its period list from configSemestre.Periodos, so configSemestre must not be Nothing
    ''' when this runs.
    ''' </summary>
    Public Function GetInicioMomentoAtivoFimProximo(ByVal momentoAtivo As OrganizacaoPeriodo) As Tuple(Of Date, Date)
        Return Semestres.MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(momentoAtivo, configSemestre.Periodos)
    End Function

    ''' <summary>
    ''' The one-argument overload asks the instance helper. The two-argument overload instead goes
    ''' through the shared version with configSemestre.Periodos, so it needs configSemestre set.
    ''' </summary>
    Public Function GetDatasMinMaxInicioProximoPeriodo(ByVal idMaxPeriodo As Integer) As Tuple(Of Date, Date)
        Return _helper.GetDatasMinMaxInicioProximoPeriodo(idMaxPeriodo)
    End Function
    Public Function GetDatasMinMaxInicioProximoPeriodo(ByVal idMinPeriodo As Integer, ByVal idMaxPeriodo As Integer) As Tuple(Of Date, Date)
        Return GetDatasMinMaxInicioProximoPeriodo(configSemestre.Periodos, idMinPeriodo, idMaxPeriodo)
    End Function
    Public Shared Function GetDatasMinMaxInicioProximoPeriodo(ByVal periodos As IEnumerable(Of OrganizacaoPeriodo), ByVal idMinPeriodo As Integer, ByVal idMaxPeriodo As Integer) As Tuple(Of Date, Date)
        Return Semestres.MomentosDeAvaliacaoHelper.GetDatasMinMaxInicioProximoPeriodo(periodos, idMinPeriodo, idMaxPeriodo)
    End Function

    ''' <summary>
    ''' Stateless pass-through that returns a pair of dates for the periods between idMinPeriodo and
    ''' idMaxPeriodo in the given list.
    ''' </summary>
    Public Shared Function GetDatasMinMax(ByVal periodos As IEnumerable(Of OrganizacaoPeriodo), ByVal idMinPeriodo As Integer, ByVal idMaxPeriodo As Integer) As Tuple(Of Date, Date)
        Return Semestres.MomentosDeAvaliacaoHelper.GetDatasMinMax(periodos, idMinPeriodo, idMaxPeriodo)
    End Function

    ''' <summary>
    ''' Each of the following instance methods hands its arguments unchanged to the wrapped helper
    ''' and returns its answer.
    ''' </summary>
    Public Function GetNumOrdemParaCriterios(ByVal idMomento As Integer) As Integer
        Return _helper.GetNumOrdemParaCriterios(idMomento)
    End Function
    Public Function GetPrimeiroMomento() As OrganizacaoPeriodo
        Return _helper.GetPrimeiroMomento()
    End Function
    Public Function IsMomentoAtivo(ByVal m As OrganizacaoPeriodo) As Boolean
        Return _helper.IsMomentoAtivo(m)
    End Function
    Public Function SintesesBloqueadas(ByVal periodo As Integer, ByVal periodoAtivo As Integer) As Boolean
        Return _helper.SintesesBloqueadas(periodo, periodoAtivo)
    End Function
    Public Function AvaliacoesBloqueadas(ByVal periodo As Integer, ByVal periodoAtivo As Integer) As Boolean
        Return _helper.AvaliacoesBloqueadas(periodo, periodoAtivo)
    End Function

    ''' <summary>
    ''' The getter checks _helper for Nothing and returns False in that case. The setter writes
    ''' straight to the helper.
    ''' </summary>
    Public Property HasConfig As Boolean
        Set(value As Boolean)
            _helper.HasConfig = value
        End Set
        Get
            Return _helper IsNot Nothing AndAlso _helper.HasConfig
        End Get
    End Property

    ''' <summary>
    ''' Kept only on the wrapped helper, so setting it here changes what the helper itself uses in
    ''' later calls.
    ''' </summary>
    Public Property configSemestre As ConfigTurmaAvaliacaoSemestres
        Set(value As ConfigTurmaAvaliacaoSemestres)
            _helper.configSemestre = value
        End Set
        Get
            Return _helper.configSemestre
        End Get
    End Property
    ''' <summary>
    ''' Builds a local Momento that shares both lists with the service result instead of cloning
    ''' them.
    ''' </summary>
    Private Function MomentoFromServices(ByVal m As Semestres.MomentosDeAvaliacaoHelper.Momento) As Momento
        Return New Momento() With {
            .configExtra = m.configExtra,
            .momentos = m.momentos
        }
    End Function
    ''' <summary>
    ''' Values start at 1, so each member equals its position in the menu. For example, Momento3
    ''' converts to the integer 3.
    ''' </summary>
    Public Enum MomentoParaMenu
        Momento1 = 1
        Momento2 = 2
        Momento3 = 3
        Momento4 = 4
    End Enum
End Class
