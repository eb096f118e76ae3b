' Builds report data for one school year and period from a data warehouse, then pushes it into
' Crystal Reports subreports as formulas and data sources. Init loads the warehouse and ends with
' ChangePeriodo, which sets the period dates that the enrolment filters, year queries and absence
' counts read. SetIntervalosNotas must run before any grade table, chart or grade-list method,
' because they index the grade categories and read the flattened grade arrays it fills. Pupil,
' class and subject lists are memoised per key in private dictionaries, so repeated report
' sections reuse one warehouse query. The DL54 chart and detail methods depend on EstatDL54, which
' is created by one of the InitEstatDL54 methods. Shared helpers turn organisation periods into
' PeriodoEB135 values and their display names.
Imports System.Drawing
Imports System.IO
Imports DL54
Imports DW
Imports ICSharpCode.SharpZipLib
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarMais.Core
Imports InovarMais.Core.Charts
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.NotasHelper

Public Class CRViewModelDataWareHousingBase
    ''' <summary>
    ''' Read only by GetDetalhesDL54, to format pupil names in the detail rows.
    ''' </summary>
    Protected Property su As New InovarServices.GLOBAL_.UtilService

    ''' <summary>
    ''' Stays Basico until Init overwrites it. GetAlunosTurmaInscritos always filters class pupils
    ''' by this value, not by a caller-supplied type.
    ''' </summary>
    Protected Property TIPO_ENSINO As DW.TipoEnsino = DW.TipoEnsino.Basico
    ''' <summary>
    ''' Holds the current period selection. TipoOrg, Periodo and the DL54 chart queries read through
    ''' it, so it must be set by ChangePeriodo before any of them is used.
    ''' </summary>
    Protected Property PeriodosConfig As PeriodoEB135

    Public ReadOnly Property TipoOrg As DW.TipoOrganizacao
        Get
            Return PeriodosConfig.TipoOrg
        End Get
    End Property

    ''' <summary>
    ''' Used as the period for every grade lookup. Cast to Integer, it also gives the number of
    ''' periods counted in GetAvaliacoesPorGama.
    ''' </summary>
    Public ReadOnly Property Periodo As DW.PeriodsEnum
        Get
            Return PeriodosConfig.Periodo
        End Get
    End Property

    ''' <summary>
    ''' Passed to every DL54 statistics service this class creates.
    ''' </summary>
    Protected Property AnoLetivo As Integer
    ''' <summary>
    ''' The single warehouse that all pupil, class, subject, lesson and date queries read.
    ''' </summary>
    Protected Property Armazem As DW.WareHouse
    ''' <summary>
    ''' The current year level, used by the parameterless year overloads and, in
    ''' GetAlunosTurmaInscritosComNotas, to choose between qualitative and numeric grades.
    ''' </summary>
    Protected Property Level As DW.LevelEnum

    ''' <summary>
    ''' Set once by Init from the warehouse's first-period start date, before the first
    ''' ChangePeriodo call.
    ''' </summary>
    Protected Property _inicioPrimeiroPeriodo As Date
    ''' <summary>
    ''' Recomputed by each ChangePeriodo call. _fimPeriodo is the cut-off date for enrolment filters
    ''' and year-pupil queries, and the end of the absence range.
    ''' </summary>
    Protected Property _inicioPeriodo As Date
    Protected Property _fimPeriodo As Date

    ''' <summary>
    ''' Grade categories in report order. GetAvaliacoesPorGama and the grade chart read positions 0
    ''' to 4, so this list must hold at least five entries.
    ''' </summary>
    Protected Property intervalosNotas As List(Of ClassesNotas)
    ''' <summary>
    ''' The four arrays are always rebuilt together from intervalosNotas by SetIntervalosNotas.
    ''' _todasNotas is the denominator set for every percentage.
    ''' </summary>
    Protected Property _todasNotas As String()
    Protected Property _todasNotasNegativas As String()
    Protected Property _todasNotasPositivas As String()
    Protected Property _todasNotasMerito As String()

    ''' <summary>
    ''' Nothing until one of the InitEstatDL54 methods runs. The DL54 methods that check for Nothing
    ''' return Nothing, or return result unchanged, while it is unset.
    ''' </summary>
    Protected Property EstatDL54 As DL54_EstatisticaAvaliacaoService

    ''' <summary>
    ''' Each cache entry is filled on first request and kept for the life of the instance, except
    ''' the year pupils, which are dropped when the period changes.
    ''' </summary>
    Private _cacheAlunosTurma As New Dictionary(Of String, List(Of DW.Entities.Student))
    ''' <summary>
    ''' Keyed by level alone. The stored lists were queried with the _fimPeriodo in force at fill
    ''' time, which is why ChangePeriodo empties this dictionary.
    ''' </summary>
    Private _cacheAlunosAno As New Dictionary(Of DW.LevelEnum, List(Of DW.Entities.Student))
    ''' <summary>
    ''' Filled through GetTurmas. The cached list keeps any level-prefixed names that
    ''' GetTurmasPorAno gave the classes when it was first built.
    ''' </summary>
    Private _cacheTurmas As New Dictionary(Of DW.LevelEnum, List(Of DW.Entities.Classe))
    Private _cacheDisciplinas As New Dictionary(Of DW.LevelEnum, List(Of DW.Entities.DisciplinaTurma))

    ''' <summary>
    ''' Leaves the warehouse and period unset. A derived class using this constructor must call Init
    ''' before any other member.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(tipoEnsino As DW.TipoEnsino, levelsCarregarWareHouse As DW.LevelEnum(), levelActual As DW.LevelEnum, anoLetivo As Integer, p As PeriodoEB135, escolaAcores As Boolean, nif As String)
        Init(tipoEnsino, levelsCarregarWareHouse, levelActual, anoLetivo, p, escolaAcores, nif)
    End Sub

    ''' <summary>
    ''' The order matters. TIPO_ENSINO and Level are set first, then the warehouse is loaded.
    ''' ChangePeriodo runs last because it reads Armazem to resolve the period dates.
    ''' </summary>
    Protected Sub Init(tipoEnsino As DW.TipoEnsino, levelsCarregarWareHouse As DW.LevelEnum(), levelActual As DW.LevelEnum, anoLetivo As Integer, p As PeriodoEB135, escolaAcores As Boolean, nif As String)
        TIPO_ENSINO = tipoEnsino
        Level = levelActual

        ' The loader receives the school year, the Azores flag, the tax number and the levels to
        ' load. Only the levels in levelsCarregarWareHouse are passed in for loading.
        Dim dwLoader As New DataWareHouseLoader(anoLetivo, escolaAcores, nif, levelsCarregarWareHouse)
        Dim profissional As Boolean = tipoEnsino = DW.TipoEnsino.Profissional
        Dim basico As Boolean = True
        ' profissional is passed as both the first and the last flag, and basico is always True.
        ' The remaining flags are fixed.
        Armazem = dwLoader.GetWareHouse(profissional, False, False, False, True, basico, True, True, profissional)

        Me.AnoLetivo = anoLetivo
        ' The first-period start is read once here and is not changed by later period switches.
        _inicioPrimeiroPeriodo = Armazem.DataInicio1Periodo()
        ChangePeriodo(p)
    End Sub

    ''' <summary>
    ''' Only _inicioPeriodo and _fimPeriodo change here. Lists already cached by the Get methods are
    ''' kept, except the year pupils, which depend on the period end.
    ''' </summary>
    Public Sub ChangePeriodo(p As PeriodoEB135)
        ' Assigned first, because the two lines below read TipoOrg and Periodo from it.
        PeriodosConfig = p

        Dim tipo As DW.TipoOrganizacao = PeriodosConfig.TipoOrg
        Dim per = PeriodosConfig.Periodo
        ' The start and end dates are resolved by the warehouse from both the period value and the
        ' organisation type.
        _inicioPeriodo = Armazem.DataPeriodoInicio(per, tipo)
        _fimPeriodo = Armazem.DataPeriodoFim(per, tipo)
        ' Class-pupil lists survive because they are cached unfiltered and InscritosAte is applied
        ' on each call. Primary-cycle class lists in _cacheTurmas keep the enrolment of the period
        ' in force when they were first built.
        _cacheAlunosAno.Clear()
    End Sub

    ''' <summary>
    ''' usarNumericas decides only how _todasNotas is flattened. The merit, negative and positive
    ''' arrays are always built from the same categories either way. Call this before any grade
    ''' table or chart.
    ''' </summary>
    Protected Sub SetIntervalosNotas(intervalosNotas As List(Of ClassesNotas), usarNumericas As Boolean)
        Me.intervalosNotas = intervalosNotas
        If usarNumericas Then _todasNotas = ClassesNotas.GetNotasNumericasFlattened(intervalosNotas).ToArray() Else _todasNotas = ClassesNotas.GetNotasFlattened(intervalosNotas).ToArray()
        _todasNotasMerito = ClassesNotas.GetMeritoFlattened(intervalosNotas).ToArray()
        _todasNotasNegativas = ClassesNotas.GetNegativasFlattened(intervalosNotas).ToArray()
        _todasNotasPositivas = ClassesNotas.GetPositivasFlattened(intervalosNotas).ToArray()
    End Sub

    ''' <summary>
    ''' The cache key joins the class id and the enum name. For example, class "12" with Basico
    ''' gives "12_Basico", so one class can hold separate lists per teaching type. The stored list
    ''' is every enrolment match, with no date filter.
    ''' </summary>
    Protected Function GetAlunosTurma(idTurma As String, tipo As DW.TipoEnsino) As List(Of DW.Entities.Student)
        Dim key = $"{idTurma}_{tipo.ToString}"
        If _cacheAlunosTurma.ContainsKey(key) Then
            Return _cacheAlunosTurma(key)
        End If

        Dim alunosPri As List(Of DW.Entities.Student) = Armazem.Students.
            Where(Function(x) x.Matricula.IDClasse = idTurma And x.Matricula.Tipo = tipo).ToList()
        ' The returned list is the same instance that is cached, so changes a caller makes to it
        ' show up on later calls with the same key.
        _cacheAlunosTurma(key) = alunosPri
        Return alunosPri
    End Function

    ''' <summary>
    ''' The enrolment cut-off is applied on every call, so the result follows period changes even
    ''' though the underlying list is cached.
    ''' </summary>
    Protected Function GetAlunosTurmaInscritos(idTurma As String) As IEnumerable(Of DW.Entities.Student)
        Return GetAlunosTurma(idTurma, TIPO_ENSINO).InscritosAte(_fimPeriodo)
    End Function

    ''' <summary>
    ''' The choice uses the model's Level, not the class's own level. For a primary-cycle level,
    ''' pupils holding any grade in _todasNotas for the period are kept. For other levels, pupils
    ''' with numeric grades are kept.
    ''' </summary>
    Protected Function GetAlunosTurmaInscritosComNotas(idTurma As String) As List(Of DW.Entities.Student)
        If Level.NivelDeEnsino.Equals(DW.NivelDeEnsino.PrimeiroCiclo) Then
            Return GetAlunosTurmaInscritos(idTurma).ComNotas(Periodo, _todasNotas).ToList()
        Else
            Return GetAlunosTurmaInscritos(idTurma).ComNotasNumericas(Periodo).ToList()
        End If
    End Function

    ''' <summary>
    ''' The first request for a level queries the warehouse with the current period end. Later
    ''' requests return the same list until ChangePeriodo clears the cache.
    ''' </summary>
    Protected Function GetAlunosAno(lvl As DW.LevelEnum) As List(Of DW.Entities.Student)
        If _cacheAlunosAno.ContainsKey(lvl) Then
            Return _cacheAlunosAno(lvl)
        End If

        Dim list = Armazem.GetAlunosDoAno(lvl, _fimPeriodo)
        _cacheAlunosAno(lvl) = list
        Return list
    End Function

    Protected Function GetAlunosAnoInscritos(lvl As DW.LevelEnum) As IEnumerable(Of DW.Entities.Student)
        ' Applies the enrolment cut-off on top of the date-based year query.
        Return GetAlunosAno(lvl).InscritosAte(_fimPeriodo)
    End Function

    ''' <summary>
    ''' The caller chooses the grade set. For example, passing _todasNotasPositivas keeps only
    ''' pupils with a positive grade in the current period.
    ''' </summary>
    Protected Function GetAlunosAnoInscritosComNotas(lvl As DW.LevelEnum, notas As String()) As List(Of DW.Entities.Student)
        Return GetAlunosAnoInscritos(lvl).ComNotas(Periodo, notas).ToList()
    End Function

    ''' <summary>
    ''' Same rule as the class version, but decided by lvl, so a non-current level can be queried
    ''' with its own grade type.
    ''' </summary>
    Protected Function GetAlunosAnoInscritosComNotas(lvl As DW.LevelEnum) As List(Of DW.Entities.Student)
        If lvl.NivelDeEnsino.Equals(DW.NivelDeEnsino.PrimeiroCiclo) Then
            Return GetAlunosAnoInscritos(lvl).ComNotas(Periodo, _todasNotas).ToList()
        Else
            Return GetAlunosAnoInscritos(lvl).ComNotasNumericas(Periodo).ToList()
        End If
    End Function

    ''' <summary>
    ''' Uses the model's current Level.
    ''' </summary>
    Protected Function GetAlunosAnoInscritos() As IEnumerable(Of DW.Entities.Student)
        Return GetAlunosAnoInscritos(Level)
    End Function

    Protected Function GetAlunosAnoInscritosComNotas() As List(Of DW.Entities.Student)
        Return GetAlunosAnoInscritosComNotas(Level)
    End Function

    ''' <summary>
    ''' The first call for a level builds and stores the list. Later calls return that same list
    ''' instance.
    ''' </summary>
    Protected Function GetTurmas(level As DW.LevelEnum) As List(Of DW.Entities.Classe)
        If _cacheTurmas.ContainsKey(level) Then
            Return _cacheTurmas(level)
        Else
            Dim turmas = GetTurmasPorAno(level)
            _cacheTurmas(level) = turmas
            Return turmas
        End If
    End Function

    ''' <summary>
    ''' For a primary-cycle level, classes come from the class ids of enrolled year pupils,
    ''' restricted to Basico classes. For other levels, the warehouse's classes for that level are
    ''' used.
    ''' </summary>
    Private Function GetTurmasPorAno(level As DW.LevelEnum) As List(Of DW.Entities.Classe)
        If IsPrimeiroCiclo(level) Then
            ' idTurmasPor is a deferred query, so Contains re-runs the Select and Distinct for
            ' each class tested below.
            Dim idTurmasPor As IEnumerable(Of String) = GetAlunosAnoInscritos(level).Select(Function(x) x.Matricula.IDClasse).Distinct()
            Dim turmasPri = Armazem.Turmas.Where(Function(x) x.TipoEnsino = DW.TipoEnsino.Basico AndAlso idTurmasPor.Contains(x.ID))

            ' When the matched classes span more than one level, each name gets its level's short
            ' name and a space prepended. This keeps classes from different years apart after
            ' sorting by name.
            If turmasPri.GroupBy(Function(x) x.Level).Count() > 1 Then
                turmasPri.ForEach(Sub(x) x.Nome = x.Level.NomeReduzido & " " & x.Nome)
            End If

            ' Sorted by the possibly prefixed name, so prefixed classes group by level first.
            Return turmasPri.OrderBy(Function(x) x.Nome).ToList()
        Else
            Return Armazem.GetClasses(level).ToList()
        End If
    End Function

    ''' <summary>
    ''' Cached per level for the life of the instance. Period changes don't affect it.
    ''' </summary>
    Protected Function GetDisciplinas(level As DW.LevelEnum) As List(Of DW.Entities.DisciplinaTurma)
        If _cacheDisciplinas.ContainsKey(level) Then
            Return _cacheDisciplinas(level)
        End If

        Dim dts = Armazem.GetDisciplinesAno(level)
        _cacheDisciplinas(level) = dts
        Return dts
    End Function

    Public Function GetNomesDisciplinas(level As DW.LevelEnum) As List(Of String)
        Dim ds = GetDisciplinas(level)
        ' The names are ordered by the subjects' Ordem, not alphabetically. The report's column
        ' order follows this.
        Return ds _
            .OrderBy(Function(x) x.Ordem) _
            .Select(Function(x) x.Nome) _
            .ToList()
    End Function

    ''' <summary>
    ''' Pages through the ordered names. For example, with 25 subjects, skip 10 and take 10 returns
    ''' the 11th to 20th names. Skip 20 and take 10 returns the last 5. Skip 30 returns an empty
    ''' list without error.
    ''' </summary>
    Public Function GetNomesDisciplinas(level As DW.LevelEnum, numeroDeElementosParaIgnorar As Integer, numeroMaximoDeElementos As Integer) As List(Of String)
        Dim ds = GetNomesDisciplinas(level).Skip(numeroDeElementosParaIgnorar)
        ds = ds.Take(numeroMaximoDeElementos)
        Return ds.ToList()
    End Function

    ''' <summary>
    ''' An exact, case-sensitive match on the subject name.
    ''' </summary>
    Protected Function IsDisciplinaDoAno(level As DW.LevelEnum, nomeDisciplina As String) As Boolean
        Return GetDisciplinas(level).Any(Function(x) x.Nome = nomeDisciplina)
    End Function

    ''' <summary>
    ''' Formats the current period and organisation type through GetPeriodoNome.
    ''' </summary>
    Public Function GetNomePeriodo() As String
        Return GetPeriodoNome(Periodo, TipoOrg)
    End Function

    Public Function GetCategoriasAvaliacao() As List(Of ClassesNotas)
        Return Me.intervalosNotas
    End Function

    ''' <summary>
    ''' Category names in Ordem order. Requires SetIntervalosNotas to have run.
    ''' </summary>
    Public Function GetListaDeNotas() As List(Of String)
        Return intervalosNotas.OrderBy(Function(c) c.Ordem).Select(Function(c) c.Nome).ToList()
    End Function

    ''' <summary>
    ''' Builds one row per subject. Classif1 to Classif5 are pupil counts in the first five grade
    ''' categories. ClassifM is a percentage or a mean. The remaining columns are lessons planned
    ''' and given, absences, and absence percentage.
    ''' </summary>
    Protected Overridable Function GetAvaliacoesPorGama(disciplinas As List(Of String), idsTurmasParaAulasDadas As List(Of String), alunos As List(Of DW.Entities.Student), isPrimeiroCiclo As Boolean) As DataTable
        Dim resultado As DataTable = New DataTable()
        resultado.Columns.Add("Disciplina", GetType(String))
        resultado.Columns.Add("Classif1", GetType(Integer))
        resultado.Columns.Add("Classif2", GetType(Integer))
        resultado.Columns.Add("Classif3", GetType(Integer))
        resultado.Columns.Add("Classif4", GetType(Integer))
        resultado.Columns.Add("Classif5", GetType(Integer))
        resultado.Columns.Add("ClassifM", GetType(Double))
        resultado.Columns.Add("AulasP", GetType(Integer))
        resultado.Columns.Add("AulasD", GetType(Integer))
        resultado.Columns.Add("FaltasD", GetType(Integer))
        resultado.Columns.Add("Percentagem", GetType(Double))
        ' Periods 1 up to the current one are listed. For example, a Periodo with value 3 gives
        ' {1, 2, 3}, and these are the periods passed to the lesson query.
        Dim numPeriodes As Integer = CInt(Periodo)
        Dim listperiods = New List(Of Integer)
        For i As Integer = 1 To numPeriodes
            listperiods.Add(i)
        Next
        For Each item As String In disciplinas
            Dim percentagem As String
            ' In the primary cycle, ClassifM holds the percentage of positive grades among all
            ' recognised grades. Otherwise it holds the mean numeric grade. Both are two-decimal
            ' strings stored into the Double column.
            If isPrimeiroCiclo = True Then
                percentagem = alunos.PercentagemComNotas(item, Periodo, _todasNotasPositivas, _todasNotas).ToString("0.00")
            Else
                percentagem = alunos.MediaNotasNumericas(item, Periodo).ToString("0.00")
            End If
            Dim numFaltas As Integer = alunos.ContaFaltas(New DW.AbsenceTypeEnum() {DW.AbsenceTypeEnum.NJ, DW.AbsenceTypeEnum.I, DW.AbsenceTypeEnum.J}, Armazem.DataInicio1Periodo(), _fimPeriodo, item)
            Dim totalAlunos As Integer = alunos.Count
            Dim aulasprevistasxdadas = Armazem.GetAulasDadasByTurmas(idsTurmasParaAulasDadas, item, listperiods.ToArray())
            Dim numAulasDadas As Integer = aulasprevistasxdadas.Dadas
            Dim numAulasPrevistas As Integer = aulasprevistasxdadas.Previstas
            ' Possible attendances are lessons given times pupils. For example, 30 lessons, 20
            ' pupils and 45 absences give 45 / 600 × 100 = 7.5, written as "7.50". Zero lessons or
            ' zero pupils yield 0 instead of dividing by zero.
            Dim numTotalFaltas As Integer = numAulasDadas * totalAlunos
            Dim percentagemAbsences As Double = If(numTotalFaltas = 0, 0, (numFaltas / numTotalFaltas) * 100)
            ' Categories 0 to 4 fill Classif1 to Classif5 in order. Categories beyond the fifth
            ' are not counted in this table.
            resultado.Rows.Add(item, alunos.ContaTotalNotas(Periodo, item, intervalosNotas(0).Gama.ToArray), alunos.ContaTotalNotas(Periodo, item, intervalosNotas(1).Gama.ToArray), alunos.ContaTotalNotas(Periodo, item, intervalosNotas(2).Gama.ToArray), alunos.ContaTotalNotas(Periodo, item, intervalosNotas(3).Gama.ToArray), alunos.ContaTotalNotas(Periodo, item, intervalosNotas(4).Gama.ToArray), percentagem, numAulasPrevistas, numAulasDadas, numFaltas, percentagemAbsences.ToString("0.00"))
        Next
        Return resultado
    End Function

    ''' <summary>
    ''' Builds one row per subject with failure and success counts, their percentages among all
    ''' recognised grades, and flags marking either percentage at 50 or above.
    ''' </summary>
    Protected Function GetSucessoInsucesso(disciplinas As List(Of String), alunos As List(Of DW.Entities.Student)) As DataTable
        Dim resultado As DataTable = New DataTable()
        resultado.Columns.Add("Disciplina", GetType(String))
        resultado.Columns.Add("NumeroInsucesso", GetType(Integer))
        resultado.Columns.Add("PercentagemInsucesso", GetType(Double))
        resultado.Columns.Add("NumeroSucesso", GetType(Integer))
        resultado.Columns.Add("PercentagemSucesso", GetType(Double))
        resultado.Columns.Add("PaintSucesso", GetType(Boolean))
        resultado.Columns.Add("PaintInsucesso", GetType(Boolean))

        For Each item As String In disciplinas
            ' Failure counts negative grades. Success counts merit grades, not all positive
            ' grades, so the two need not add up to the total.
            Dim numInsucessos As Integer = alunos.ContaTotalNotas(Periodo, item, _todasNotasNegativas)
            Dim percentualInsucessos As String = alunos.PercentagemNotas(item, Periodo, _todasNotasNegativas, _todasNotas).ToString("0.00")
            Dim numSucessos As Integer = alunos.ContaTotalNotas(Periodo, item, _todasNotasMerito)
            Dim percentualSucessos As String = alunos.PercentagemNotas(item, Periodo, _todasNotasMerito, _todasNotas).ToString("0.00")
            ' Both sides are rounded to two decimals before comparing. For example, 49.996 becomes
            ' "50.00" and is flagged, while 49.994 becomes "49.99" and is not.
            Dim paint = CDbl(percentualInsucessos) >= CDbl(50.ToString("0.00"))
            Dim paint2 = CDbl(percentualSucessos) >= CDbl(50.ToString("0.00"))

            ' These two subjects are never highlighted. Trim lets names with surrounding spaces
            ' still match.
            If Trim(item) = "Educação Moral e Religiosa" OrElse Trim(item) = "Educação Física" Then
                paint = False
                paint2 = False
            End If

            ' paint2, the success flag, goes to PaintSucesso and paint, the failure flag, goes to
            ' PaintInsucesso, matching the column order declared above.
            resultado.Rows.Add(item, numInsucessos, percentualInsucessos, numSucessos, percentualSucessos, paint2, paint)
        Next

        Return resultado
    End Function

    ''' <summary>
    ''' Uses the subject names themselves as the column legends.
    ''' </summary>
    Protected Function GetGraficoIntervaloNotasPorDisciplina(disciplinas As List(Of String), alunos As List(Of DW.Entities.Student)) As Byte()
        Return GetGraficoIntervaloNotasPorDisciplina(disciplinas, disciplinas, alunos)
    End Function

    ''' <summary>
    ''' Draws a stacked bar chart with one column per subject and one series per grade category.
    ''' Each segment is the percentage of recognised grades falling in that category, and the result
    ''' is returned as image bytes.
    ''' </summary>
    Protected Function GetGraficoIntervaloNotasPorDisciplina(disciplinasLegenda As List(Of String), disciplinas As List(Of String), alunos As List(Of DW.Entities.Student)) As Byte()
        Dim _colors As New List(Of Color)
        Dim vermelhn As Color = Color.Red
        Dim laranja As Color = Color.Orange
        Dim amarelo As Color = Color.Yellow
        Dim verdep As Color = Color.LightGreen
        Dim verdet As Color = Color.Green
        ' Positions 1 to 5 index both intervalosNotas and the colour list, running from red for
        ' the first category to dark green for the fifth.
        Dim gamaQualitativa() As Integer = {1, 2, 3, 4, 5}
        _colors.AddRange(New Color() {vermelhn, laranja, amarelo, verdep, verdet})
        Dim _m1 As New List(Of Double)
        Dim _m2 As New List(Of Double)
        Dim _m3 As New List(Of Double)
        Dim _m4 As New List(Of Double)
        Dim _m5 As New List(Of Double)
        ' 710 × 500 matches the default size used by BuildGraficoDL54.
        Dim _leitosdize As Integer = 710
        Dim _alturadize As Integer = 500
        Dim bc As New InovarMais.Core.Charts.BarChart("", _leitosdize, _alturadize)
        bc.StackSeries = True
        ' Legends come from disciplinasLegenda, while values are computed from disciplinas. The
        ' two lists must align by position, for example short labels for full subject names.
        bc.SetColumnLegends(disciplinasLegenda)
        Dim listaUsadas As New List(Of String)
        For Each nivel In gamaQualitativa
            Dim _percentages As New List(Of Double)
            Dim gamaCategoria = intervalosNotas(nivel - 1)
            Dim arrayGama = gamaCategoria.Gama.ToArray
            For Each ditem In disciplinas
                ' The share of this category's grades among all grades in _todasNotas for the
                ' period, rounded to two decimals.
                Dim porcentagem As Double = alunos.PercentagemNotas(ditem, Periodo, arrayGama, _todasNotas)
                _percentages.Add(Math.Round(porcentagem, 2))
            Next

            ' The label is the first and last grade of the range. For example, a range {"1", "2"}
            ' gives "1-2". The range must not be empty.
            Dim labelCol As String = arrayGama(0) & "-" & arrayGama(arrayGama.Count - 1)

            ' If two categories produce the same label, only the first becomes a series, so the
            ' chart then has fewer than five stacks.
            If Not listaUsadas.Contains(labelCol) Then
                bc.AddValueSeries(labelCol, _percentages, _colors(nivel - 1))
                listaUsadas.Add(labelCol)
            End If
        Next
        ' Generate must run before ToByteArray so the series are rendered into the image.
        bc.Generate()
        Return bc.ToByteArray()
    End Function

    Protected Shared Function IsPrimeiroCiclo(lvl As DW.LevelEnum) As Boolean
        Return lvl.NivelDeEnsino.Equals(DW.NivelDeEnsino.PrimeiroCiclo)
    End Function

    ''' <summary>
    ''' Turns requested periods into PeriodoEB135 values. With no moments, an unknown organisation,
    ''' or no non-intercalary periods, each requested number becomes a three-term period whose Id is
    ''' that number.
    ''' </summary>
    Friend Overloads Shared Function GetPeriodoEnums(periodos As List(Of Integer), momentos As List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo)) As List(Of PeriodoEB135)
        If momentos Is Nothing OrElse Not momentos.Any() Then
            Return periodos.Select(Function(x) New PeriodoEB135() With {.TipoOrg = DW.TipoOrganizacao.Horario3PeriodosTradicionais, .Periodo = x, .Id = x}).ToList()
        End If

        Dim org = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetById(momentos(0).IdOrganizacao)
        If org Is Nothing Then
            Return periodos.Select(Function(x) New PeriodoEB135() With {.TipoOrg = DW.TipoOrganizacao.Horario3PeriodosTradicionais, .Periodo = x, .Id = x}).ToList()
        End If

        ' Fetches the organisation's periods without intercalary ones. The first moment's
        ' organisation is taken as the organisation for all moments.
        Dim org2 = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetPeriodosSemIntercalares(org.Id)
        If org2 Is Nothing OrElse Not org2.Any() Then
            Return periodos.Select(Function(x) New PeriodoEB135() With {.TipoOrg = DW.TipoOrganizacao.Horario3PeriodosTradicionais, .Periodo = x, .Id = x}).ToList()
        End If

        ' Organisation types other than semesters and tests fall back to three traditional terms.
        Dim tipoOrg As DW.TipoOrganizacao = DW.TipoOrganizacao.Horario3PeriodosTradicionais
        If org.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario2Semestres Then
            tipoOrg = DW.TipoOrganizacao.Horario2Semestres
        ElseIf org.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario3Testes Then
            tipoOrg = DW.TipoOrganizacao.Horario3Testes
        End If

        'todos os solicitados e seus ids
        Dim res As New List(Of PeriodoEB135)
        Dim index As Integer = 1
        ' index counts every organisation period by start date, requested or not. For example, if
        ' only the second period is requested, it still maps from index 2. In this path, selection
        ' comes from the moment ids and periodos is not read.
        For Each p As InovarDal.IdentOrmModel.OrganizacaoPeriodo In org2.OrderBy(Function(x) x.Inicio)
            If momentos.Any(Function(x) x.Id = p.Id) Then
                Dim periodoEb As New PeriodoEB135() With {
                    .TipoOrg = tipoOrg,
                    .Periodo = GetPeriodEnumFromIndex(index, tipoOrg),
                    .Id = p.Id
                }
                res.Add(periodoEb)
            End If
            index += 1
        Next

        Return res
    End Function

    ''' <summary>
    ''' Builds one PeriodoEB135 whose Periodo is always the cast of the given number. The
    ''' organisation type and Id depend on the moment. Id is the number itself for a missing moment,
    ''' a traditional or unknown organisation, or a moment absent from the list, and the moment's id
    ''' otherwise.
    ''' </summary>
    Friend Overloads Shared Function GetPeriodoEnum(periodo As Integer, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As PeriodoEB135
        Dim org = DW.TipoOrganizacao.Horario3PeriodosTradicionais
        Dim tipo = CType(periodo, DW.PeriodsEnum)
        If momento IsNot Nothing Then
            'ver os tipos e id, se todos forem adicionar tal e qual...
            Dim orig = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetById(momento.IdOrganizacao)
            ' A missing organisation is treated the same as a three-term one.
            If orig Is Nothing OrElse orig.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario3PeriodosTradicionais Then
                Return New PeriodoEB135() With {
                    .TipoOrg = org,
                    .Periodo = tipo,
                    .Id = periodo
                }
            End If

            Dim org2 = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetPeriodosSemIntercalares(orig.Id)
            If org2 Is Nothing OrElse Not org2.Any() Then
                Return New PeriodoEB135() With {
                    .TipoOrg = org,
                    .Periodo = tipo,
                    .Id = momento.Id
                }
            End If

            Dim lista As List(Of InovarDal.IdentOrmModel.OrganizacaoPeriodo) = org2.OrderBy(Function(x) x.Inicio).ToList()

            ' From here on org holds the mapped type, so even the final fallback return carries
            ' the semester or test type when the moment isn't found in the list.
            If orig.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario2Semestres Then
                org = DW.TipoOrganizacao.Horario2Semestres
            ElseIf orig.Tipo = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario3Testes Then
                org = DW.TipoOrganizacao.Horario3Testes
            End If

            'ver qual é o index
            Dim i As Integer = 1
            For Each mom In lista
                If momento.Id = mom.Id Then
                    Return New PeriodoEB135() With {
                        .TipoOrg = org,
                        .Periodo = tipo,
                        .Id = momento.Id
                    }
                End If
                i += 1
            Next
        End If
        Return New PeriodoEB135() With {
            .TipoOrg = org,
            .Periodo = tipo,
            .Id = periodo
        }
    End Function

    ''' <summary>
    ''' 1 maps to P1. 2 maps to S2 for semesters and P2 otherwise. 3 maps to T3 for tests and P3
    ''' otherwise. Any other index, such as 4, maps to P3.
    ''' </summary>
    Private Overloads Shared Function GetPeriodEnumFromIndex(index As Integer, tipoOrg As InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao) As DW.PeriodsEnum
        Select Case index
            Case 1
                Return DW.PeriodsEnum.P1
            Case 2
                If tipoOrg = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario2Semestres Then
                    Return DW.PeriodsEnum.S2
                Else
                    Return DW.PeriodsEnum.P2
                End If
            Case 3
                If tipoOrg = InovarDal.IdentOrmModel.Organizacao.TipoOrganizacao.Horario3Testes Then
                    Return DW.PeriodsEnum.T3
                Else
                    Return DW.PeriodsEnum.P3
                End If
            Case Else
                Return DW.PeriodsEnum.P3
        End Select
    End Function

    ''' <summary>
    ''' Semester names are "p" + "º S", except value 3, which is named "2º S". Test names are "p" +
    ''' "º T", with value 3 named "4º T" and value 4 named "3º T". Any other organisation gets "p" +
    ''' "º P". For example, value 1 under three terms gives "1º P".
    ''' </summary>
    Friend Overloads Shared Function GetPeriodoNome(periodo As DW.PeriodsEnum, org As DW.TipoOrganizacao)
        Dim p = CInt(periodo)
        If org = DW.TipoOrganizacao.Horario2Semestres Then
            If p = 3 Then
                Return "2º S"
            Else
                Return p.ToString() & "º S"
            End If
        ElseIf org = DW.TipoOrganizacao.Horario3Testes Then
            If p = 3 Then
                Return "4º T"
            ElseIf p = 4 Then
                Return "3º T"
            Else
                Return p.ToString() & "º T"
            End If
        End If
        Return p.ToString() & "º P"
    End Function

    ''' <summary>
    ''' Maps codes 1 to 9 to registration situations. A code outside that range has no entry, so
    ''' indexing the dictionary with it throws KeyNotFoundException.
    ''' </summary>
    Friend Function BuildSituacaoMatricula() As Dictionary(Of Integer, DW.RegistrationSituationEnum)
        Return New Dictionary(Of Integer, DW.RegistrationSituationEnum) From {
            {1, DW.RegistrationSituationEnum.Normal},
            {2, DW.RegistrationSituationEnum.Repetente},
            {3, DW.RegistrationSituationEnum.Integrado},
            {4, DW.RegistrationSituationEnum.OrdemInscricao},
            {5, DW.RegistrationSituationEnum.Transferido},
            {6, DW.RegistrationSituationEnum.Desistencia},
            {7, DW.RegistrationSituationEnum.Reingresso},
            {8, DW.RegistrationSituationEnum.ErroUtilizador},
            {9, DW.RegistrationSituationEnum.RegistoAnulado}
            }
    End Function

    ''' <summary>
    ''' Maps codes 1 to 5 to absence types. Other codes have no entry.
    ''' </summary>
    Friend Function BuildTipoFalta() As Dictionary(Of Integer, DW.AbsenceTypeEnum)
        Return New Dictionary(Of Integer, DW.AbsenceTypeEnum) From {
            {1, DW.AbsenceTypeEnum.NJ},
            {2, DW.AbsenceTypeEnum.NJD},
            {3, DW.AbsenceTypeEnum.J},
            {4, DW.AbsenceTypeEnum.I},
            {5, DW.AbsenceTypeEnum.NA}
            }
    End Function

    ''' <summary>
    ''' The keys are case-sensitive, so "m" or "f" find no entry.
    ''' </summary>
    Friend Function BuildGenero() As Dictionary(Of String, DW.GenderEnum)
        Return New Dictionary(Of String, DW.GenderEnum) From {
            {"M", DW.GenderEnum.Masculino},
            {"F", DW.GenderEnum.Feminino},
            {"", DW.GenderEnum.Todos}
            }
    End Function

    ''' <summary>
    ''' Numbers pupils within each school-and-class pair in the configured order: alphabetical, by
    ''' process number, or by class order. For example, sorted A (T1), B (T2), C (T1) gives A=1,
    ''' B=1, C=2. A repeated enrolment key keeps its first number.
    ''' </summary>
    Friend Function GetOrdemAluno(alunos As List(Of InovarServices.DALDTOs.DTOFinalPeriodoAluno)) As Dictionary(Of Integer, Integer)
        Dim res As New Dictionary(Of Integer, Integer)
        Dim hWeb As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim sorted As New List(Of InovarServices.DALDTOs.DTOFinalPeriodoAluno)
        Dim ht As New Dictionary(Of String, Integer)
        If hWeb.Config.OrdenarPautaAlfabeticamente Then
            sorted = alunos.OrderBy(Function(x) x.Aluno).ToList()
        ElseIf hWeb.Config.NumPautaTurmaProcesso Then
            sorted = alunos.OrderBy(Function(x) x.Processo).ToList()
        Else
            sorted = alunos.OrderBy(Function(x) x.OrdemNaTurma).ToList()
        End If

        ' The last valid index. An empty list gives -1, so the loop doesn't run and an empty
        ' dictionary is returned.
        Dim totalAlunos As Integer = sorted.Count - 1
        For i As Integer = 0 To totalAlunos
            Dim aluno = sorted(i)
            If Not res.ContainsKey(aluno.PK_Matricula) Then
                Dim turma = aluno.Escola & aluno.Turma
                ' Each school-and-class key starts at 1 on first sight. The counter then advances
                ' only when a new enrolment is numbered.
                If Not ht.ContainsKey(turma) Then ht(turma) = 1
                res(aluno.PK_Matricula) = ht(turma)
                ht(turma) += 1
            End If
        Next
        Return res
    End Function

    Friend Sub FillGamasSucessoInsucesso(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, succes As String, insucses As String)
        ' Defaults to the "EB135_Sub_a" subreport.
        FillGamasSucessoInsucesso(crRpt, "EB135_Sub_a", succes, insucses)
    End Sub

    Friend Sub FillGamasSucessoInsucesso(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, subReport As String, succes As String, insucses As String)
        Dim sb2a As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports(subReport)
        sb2a.SetFormula("Insucesso", insucses)
        sb2a.SetFormula("Sucesso", succes)
    End Sub

    Friend Sub FillNotas(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, l() As String)
        FillNotas(crRpt, "EB135_SubA", l)
    End Sub

    ''' <summary>
    ''' Writes Classif1 to Classif5 from the first five entries of l, which must hold at least five
    ''' items.
    ''' </summary>
    Friend Sub FillNotas(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, subReport As String, l() As String)
        Dim sb2a As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports(subReport)
        For i As Integer = 0 To 4
            sb2a.SetFormula("Classif" & i + 1, l(i))
        Next
    End Sub

    ''' <summary>
    ''' Writes PercentClassific1 to PercentClassific5 from columns 0 to 4 of the first row of dt.
    ''' </summary>
    Friend Sub FillPercents(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, dt As DataTable)
        Dim sb2a As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports("EB135_SubA")
        For i As Integer = 0 To 4
            sb2a.SetFormula("PercentClassific" & i + 1, dt.Rows(0)(i))
        Next
    End Sub

    ''' <summary>
    ''' Writes the same five formulas into three subreports. Rows 0, 1 and 2 of dt's "Media" column
    ''' supply the class mean, the year mean and the deviation, so dt needs at least three rows.
    ''' </summary>
    Friend Sub PreencheTotais(dt As DataTable, crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, totalTurma As Integer, totalAno As Integer)
        Dim sc As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports("EB135_Sub_c2")
        sc.SetFormula("TotalTurma", totalTurma)
        sc.SetFormula("TotalAno", totalAno)
        sc.SetFormula("MediaTurma", dt.Rows(0)("Media"))
        sc.SetFormula("MediaAno", dt.Rows(1)("Media"))
        sc.SetFormula("Desvio", dt.Rows(2)("Media"))

        Dim sc2 As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports("EB135_Sub_c3")
        sc2.SetFormula("TotalTurma", totalTurma)
        sc2.SetFormula("TotalAno", totalAno)
        sc2.SetFormula("MediaTurma", dt.Rows(0)("Media"))
        sc2.SetFormula("MediaAno", dt.Rows(1)("Media"))
        sc2.SetFormula("Desvio", dt.Rows(2)("Media"))

        Dim sd As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports("EB135_SubD")
        sd.SetFormula("TotalTurma", totalTurma)
        sd.SetFormula("TotalAno", totalAno)
        sd.SetFormula("MediaTurma", dt.Rows(0)("Media"))
        sd.SetFormula("MediaAno", dt.Rows(1)("Media"))
        sd.SetFormula("Desvio", dt.Rows(2)("Media"))
    End Sub

    Friend Sub FillInfoReport(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, turma As String, nomePeriodo As String, nomeAno As String, nomeEscola As String, anoletivo As String)
        ' " Ano" is appended to the year name before it is written.
        crRpt.SetFormula("AnoEscolar", nomeAno & " Ano")
        crRpt.SetFormula("NomeTurma", turma)
        crRpt.SetFormula("NomeEscola", nomeEscola)
        crRpt.SetFormula("Periodo", nomePeriodo)
        crRpt.SetFormula("AnoLectivo", anoletivo)
    End Sub

    ''' <summary>
    ''' Sets only the year, class and period formulas on the named subreport.
    ''' </summary>
    Friend Sub FillInfoSubReport(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, subReportName As String, turma As String, nomePeriodo As String, nomeAno As String, nomeEscola As String, anoletivo As String)
        Dim sc = crRpt.Subreports(subReportName)
        sc.SetFormula("AnoEscolar", nomeAno & " Ano")
        sc.SetFormula("NomeTurma", turma)
        sc.SetFormula("Periodo", nomePeriodo)
    End Sub

    Friend Sub FillChartNotas(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, image As Byte())
        FillChart(crRpt, "EB135_SubB", image)
    End Sub

    ''' <summary>
    ''' The image is wrapped in a one-row table, bound as the data source of the subreport's first
    ''' table, and the local table is then disposed.
    ''' </summary>
    Friend Sub FillChart(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, subReportName As String, image As Byte(), Optional nomeColuna As String = "grafico")
        Dim dt As DataTable = ChartToTable(image, nomeColuna)
        crRpt.Subreports(subReportName).Database.Tables(0).SetDataSource(dt)
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' The column name must match the field the subreport expects: "grafico" by default, or "foto"
    ''' for the DL54 charts.
    ''' </summary>
    Friend Function ChartToTable(image As Byte(), Optional nomeColuna As String = "grafico") As DataTable
        'Referencias para gráfico
        Dim dt = New DataTable()
        dt.Columns.Add(nomeColuna, GetType(Byte()))
        dt.Rows.Add(image)
        Return dt
    End Function

    ''' <summary>
    ''' Columns 0 to 16 feed MT1 to MT17, and column 17 feeds the overall mean formulas. Row 0 is
    ''' required. Row 1 (MA) and row 2 (D) are written only when present.
    ''' </summary>
    Friend Sub FillTabelaMedias(dt As DataTable, crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, subReport As String)
        Dim sb2a As CrystalDecisions.CrystalReports.Engine.ReportDocument = crRpt.Subreports(subReport)

        For i As Integer = 0 To 16
            sb2a.SetFormula("MT" & i + 1, dt.Rows(0)(i))
            If dt.Rows.Count > 1 Then
                sb2a.SetFormula("MA" & i + 1, dt.Rows(1)(i))
            End If

            If dt.Rows.Count > 2 Then
                sb2a.SetFormula("D" & i + 1, dt.Rows(2)(i))
            End If
        Next

        sb2a.SetFormula("MTMedia", dt.Rows(0)(17))
        If dt.Rows.Count > 1 Then
            sb2a.SetFormula("MAMedia", dt.Rows(1)(17))
        End If
        If dt.Rows.Count > 2 Then
            sb2a.SetFormula("DMedia", dt.Rows(2)(17))
        End If
    End Sub

    ''' <summary>
    ''' Creates the DL54 service for the whole school year, with no pupil, class or level filter.
    ''' </summary>
    Friend Sub InitEstatDL54ByAnoLetivo(app As AppItem)
        EstatDL54 = New DL54_EstatisticaAvaliacaoService(app, AnoLetivo, Nothing, Nothing, Nothing)
    End Sub

    Friend Sub InitEstatDL54(idTurma As Integer, app As AppItem)
        'encontrar os alunos da turma servem os numeros mecanogrficos para a pesquisa
        Dim processos = GetAlunosTurmaInscritos(idTurma.ToString()).Select(Function(x) x.Number).ToList()
        EstatDL54 = New DL54_EstatisticaAvaliacaoService(app, AnoLetivo, processos, idTurma, Nothing)
    End Sub

    Friend Sub InitEstatDL54ByAno(app As AppItem)
        'encontrar os alunos do ano
        Dim processos = GetAlunosAnoInscritos().Select(Function(x) x.Number).ToList()
        EstatDL54 = New DL54_EstatisticaAvaliacaoService(app, AnoLetivo, processos, Nothing, Level.ID)
    End Sub

    Public Function GetGraficoDL54() As Tuple(Of Boolean, Byte(), Integer)
        If EstatDL54 Is Nothing Then Return Nothing
        ' The period is passed as PeriodosConfig.Id in text form. For non-traditional
        ' organisations built by GetPeriodoEnum this is the organisation period's id, not the
        ' period number.
        Dim dados = EstatDL54.GetDadosGrafico(CStr(PeriodosConfig.Id), Nothing)

        'Para cada aluno, para cada disciplina, a Avaliação das medidas listadas 1, 2 ou 3.
        Return BuildGraficoDL54(dados)
    End Function

    Public Function GetGraficoDL54Ano() As Tuple(Of Boolean, Byte(), Integer)
        If EstatDL54 Is Nothing Then Return Nothing
        Dim dados = EstatDL54.GetDadosGraficoTurmas(CStr(PeriodosConfig.Id))

        'Para cada aluno, para cada disciplina, a Avaliação das medidas listadas 1, 2 ou 3.
        Return BuildGraficoDL54(dados)
    End Function

    Public Function GetGraficoDL54DisciplinaAno(nivel As DW.NivelDeEnsino, disciplinas As List(Of String)) As Tuple(Of Boolean, Byte(), Integer)
        If EstatDL54 Is Nothing Then Return Nothing

        ' Collects the levels of the given educational stage, keyed by ID with the long name of
        ' the first level per ID. Grouping first keeps duplicate IDs from making ToDictionary
        ' throw.
        Dim niveis = DW.LevelEnum.All.Where(Function(x) x.NivelDeEnsino.Equals(nivel)).GroupBy(Function(x) x.ID).ToDictionary(Function(X) X.Key, Function(z) z.First().NomeLongo)
        Dim dados = EstatDL54.GetDadosGraficoDisciplinaAnos(CStr(PeriodosConfig.Id), disciplinas, niveis)

        'Para cada aluno, para cada disciplina, a Avaliação das medidas listadas 1, 2 ou 3.
        Return BuildGraficoDL54(dados)
    End Function

    ''' <summary>
    ''' Returns whether there is data, the image bytes, and the number of pupils considered. With no
    ''' data, the chart is returned without any series and without calling Generate, together with
    ''' False and 0, so callers can hide the section.
    ''' </summary>
    Public Function BuildGraficoDL54(dados As DL54_EstatisticaAvaliacaoService.Dl54_DadosGrafico, Optional titulo As String = "", Optional largura As Integer = 710, Optional altura As Integer = 500) As Tuple(Of Boolean, Byte(), Integer)
        'Para cada aluno, para cada disciplina, a Avaliação das medidas listadas 1, 2 ou 3.
        Dim chart As New InovarMais.Core.Charts.BarChart(titulo, largura, altura)
        If dados Is Nothing OrElse Not dados.TemDados Then
            Return Tuple.Create(False, chart.ToByteArray(), 0)
        End If

        chart.StackSeries = True
        chart.SetColumnLegends(dados.LegendasSeries)

        For Each serieValores In dados.ValueSeries
            chart.AddValueSeries(serieValores.NomeSerie, serieValores.Valores, serieValores.Cor)
        Next
        chart.Generate()
        ' Each series from the data is stacked per legend column, and the data's own flag and
        ' pupil count are returned.
        Return Tuple.Create(dados.TemDados, chart.ToByteArray(), dados.AlunosConsiderados)
    End Function

    Friend Sub FillChartDL54(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, dados As Tuple(Of Boolean, Byte(), Integer))
        ' The hide flag is the negation of the data flag, so the DL54 section is hidden when there
        ' is no data.
        crRpt.SetFormula("EscondeAvaliacaoMedidasDL54", Not dados.Item1)
        Dim sub2g = crRpt.Subreports("EB135_SubG")
        sub2g.SetFormula("NumeroAlunosConsiderados", dados.Item3)
        FillChart(crRpt, "EB135_SubG", dados.Item2, "foto")
    End Sub

    Friend Sub FillChartDL54Ano(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, dados As Tuple(Of Boolean, Byte(), Integer))
        crRpt.SetFormula("EscondeAvaliacaoMedidasDL54", Not dados.Item1)
        FillChart(crRpt, "Sub12", dados.Item2, "foto")
    End Sub

    Friend Sub FillChartDL54AnoDisciplinas(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, dados As Tuple(Of Boolean, Byte(), Integer))
        crRpt.SetFormula("EscondeAvaliacaoMedidasDL54", Not dados.Item1)
        FillChart(crRpt, "EB135_D", dados.Item2, "foto")
    End Sub

    ''' <summary>
    ''' Fills one chart subreport per educational stage, each with its own hide flag. Requires
    ''' EstatDL54 to be initialised, because each dados result is dereferenced directly.
    ''' </summary>
    Friend Sub FillChartsDL54DisciplinaAnos(crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass, disciplinas As List(Of String))
        Dim ano As New Dictionary(Of DW.NivelDeEnsino, String)
        ano.Add(DW.NivelDeEnsino.PrimeiroCiclo, "SubGraficoDL54Pri")
        ano.Add(DW.NivelDeEnsino.SegundoCiclo, "SubGraficoDL54Seg")
        ano.Add(DW.NivelDeEnsino.TerceiroCiclo, "SubGraficoDL54Ter")
        ano.Add(DW.NivelDeEnsino.Secundario, "SubGraficoDL54Sec")

        Dim temDados As Boolean = False 'Se algum tiver dados não deve esconder titulo e tabelas

        For Each nivel In ano
            Dim dados = GetGraficoDL54DisciplinaAno(nivel.Key, disciplinas)
            FillChart(crRpt, nivel.Value, dados.Item2, "foto")
            crRpt.SetFormula("Esconde" & nivel.Value, Not dados.Item1)
            If dados.Item1 Then
                temDados = True
            End If
        Next
        ' The shared DL54 title is hidden only when none of the four stages had data.
        crRpt.SetFormula("EscondeTituloDL54", Not temDados)
    End Sub

    ''' <summary>
    ''' For the "pouco eficazes" and "nada eficazes" evaluations, each pupil adds one row under that
    ''' category's next alinea. The header text includes the category count. An empty category still
    ''' adds one row with count 0. result is filled in place and also returned.
    ''' </summary>
    Protected Function GetDetalhesDL54(ByRef result As DataTable, alineasHelper As InovarServices.AlineasHelper) As DataTable
        If EstatDL54 Is Nothing Then Return result

        'Somente Pouco Eficazes e Nada Eficazes.
        For Each item In EstatDL54.GetAlunosComAvaliacaoMedidasByTipo(CStr(PeriodosConfig.Id), New List(Of DL54_AvaliacaoMedidas)({DL54_AvaliacaoMedidas.PoucoEficazes, DL54_AvaliacaoMedidas.NadaEficazes}))
            Dim alinea = alineasHelper.GetNextAlinea()
            ' The category description is lower-cased to fit inside the sentence.
            Dim texto = String.Format("Alunos com medidas do DL 54 avaliadas como {0}: ", item.Key.Descricao.ToLower())

            If item.Value.Any() Then
                For Each detalhes In item.Value
                    ' Each row shows the bold process number, the bold shortened name, and the
                    ' pupil's full subject names in small italics inside parentheses.
                    result.Rows.Add(alinea, texto & item.Value.Count, StringToBoldHTML(detalhes.Processo) & " - " & StringToBoldHTML(su.ReduzNomeEColocaPriLetraMaiuscula(detalhes.NomeAluno)) & ", " & StringToSmallItalycHTML(" (" & String.Join(", ", detalhes.Disciplinas.Select(Function(x) x.NomeExtenso)) & ")"))
                Next
            Else
                result.Rows.Add(alinea, texto & 0)
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Wraps the text in bold tags. It is used for the process number and pupil name in the DL54
    ''' detail rows.
    ''' </summary>
    Protected Function StringToBoldHTML(s As String) As String
        Return "<b>" & s & "</b>"
    End Function

    Protected Function StringToSmallItalycHTML(s As String) As String
        Return "<small><i>" & s & "</i></small>"
    End Function

    ''' <summary>
    ''' Prepends non-breaking spaces, for example "x" with the default 3 becomes
    ''' "&amp;nbsp;&amp;nbsp;&amp;nbsp;x". A count of 0 returns s unchanged.
    ''' </summary>
    Protected Function AddWithSpacesHTML(s As String, Optional totalSpaces As Integer = 3) As String
        Return String.Concat(Enumerable.Repeat("&nbsp;", totalSpaces)) & s
    End Function
End Class
