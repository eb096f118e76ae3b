' Caches per-class scheduling settings for a session, holds school-year period data, and keeps
' chart state in ASP.NET session storage. SessionHelperConfigTurmasGlobal builds one
' SessionHelperConfigsTurma per class id on first request and answers date and flag queries from
' that cache. It builds an entry either from the class's raw extra data, read through the service
' from DadosExtraTurmaFactory, or from a preloaded DadosExtraTurmaLookup. Defaults passed to
' DefinePorOmissao fill the three flags when a class lacks the matching section.
' SessionHelperAnoLectivoProfissional keeps school-year period dates and the active period's text
' forms, and SessionHelperGraficosTelerik reads and writes chart inputs under fixed session keys.
Imports InovarDal
Imports InovarMais.Core.Shared

Public Class SessionHelperConfigTurmasGlobal
    ''' <summary>
    ''' Cache keyed by class id. Entries stay until Remove is called for that id, and nothing else
    ''' here evicts them.
    ''' </summary>
    Private _ConfigTurma As New Dictionary(Of Integer, SessionHelperConfigsTurma)
    ''' <summary>
    ''' Passed to the service factory and to every lookup call, so all entries are built against the
    ''' same application context.
    ''' </summary>
    Private _appItem As AppItem


    Public Sub New(appItem As AppItem)
        Me._appItem = appItem
    End Sub

    ''' <summary>
    ''' Fallback flag values, used by Monta only when a class's extra data has no evaluation or
    ''' summary section.
    ''' </summary>
    Private _calculaAulasPorOmissao As Boolean
    Private _datasRestritasPorOmissao As Boolean
    Private _propostasPorOmissao As Boolean

    ''' <summary>
    ''' Entries copy these defaults when they are built, so this must run before the first Get for a
    ''' class. Entries already cached keep their old flags unless they are removed and rebuilt.
    ''' </summary>
    Friend Sub DefinePorOmissao(calculaAulasPelosSumarios As Boolean, datasRestritasAoHorario As Boolean, utilizaPropostas As Boolean)
        Me._calculaAulasPorOmissao = calculaAulasPelosSumarios
        Me._datasRestritasPorOmissao = datasRestritasAoHorario
        Me._propostasPorOmissao = utilizaPropostas
    End Sub

    ''' <summary>
    ''' On a miss, Add reads and parses the class's data and the result is stored. Later calls
    ''' return that same instance, so changes made to its properties are seen by every later caller.
    ''' </summary>
    Public Function [Get](key As Integer) As SessionHelperConfigsTurma
        If Not _ConfigTurma.ContainsKey(key) Then
            _ConfigTurma(key) = Me.Add(key)
        End If
        Return _ConfigTurma(key)
    End Function

    ''' <summary>
    ''' Lets callers that preloaded several classes build entries without one service read per
    ''' class. If the id is already cached, the lookup is not consulted at all.
    ''' </summary>
    Public Function [Get](key As Integer, lookup As InovarServices.DadosExtraTurmaLookup) As SessionHelperConfigsTurma

        If Not _ConfigTurma.ContainsKey(key) Then
            _ConfigTurma(key) = Me.Monta(
                config:=lookup.[Get](Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(_appItem, key),
                configS:=lookup.[Get](Of InovarDal.DataStructRegular.ConfigTurmaSumario)(_appItem, key),
                temAvaliacoes:=lookup.Exists(_appItem, key, InovarServices.IDadosExtraTurmaService.Key.Avaliacoes),
                temSumarios:=lookup.Exists(_appItem, key, InovarServices.IDadosExtraTurmaService.Key.Sumarios))
        End If
        Return _ConfigTurma(key)
    End Function

    ''' <summary>
    ''' Each accessor goes through Get(idTurma), so the first query of any kind loads and caches the
    ''' class's whole configuration.
    ''' </summary>
    Public Function Inicio1P(idTurma As Integer) As Date
        Return [Get](idTurma).Inicio1P
    End Function

    Public Function Inicio2P(idTurma As Integer) As Date
        Return [Get](idTurma).Inicio2P
    End Function

    Public Function Inicio3P(idTurma As Integer) As Date
        Return [Get](idTurma).Inicio3P
    End Function

    Public Function Fim1P(idTurma As Integer) As Date
        Return [Get](idTurma).Fim1P
    End Function

    Public Function Fim2P(idTurma As Integer) As Date
        Return [Get](idTurma).Fim2P
    End Function

    Public Function Fim3P(idTurma As Integer) As Date
        Return [Get](idTurma).Fim3P
    End Function

    Public Function Intercalar1P(idTurma As Integer) As Date
        Return [Get](idTurma).Intercalar1P
    End Function

    Public Function Intercalar2P(idTurma As Integer) As Date
        Return [Get](idTurma).Intercalar2P
    End Function

    Public Function Intercalar3P(idTurma As Integer) As Date
        Return [Get](idTurma).Intercalar3P
    End Function

    Public Function UtilizaPropostas(idTurma As Integer) As Boolean
        Return [Get](idTurma).UtilizaPropostas
    End Function

    Public Function CalculaAulasPelosSumarios(idTurma As Integer) As Boolean
        Return [Get](idTurma).CalculaAulasPelosSumarios
    End Function

    Public Function DatasSumariosNaoLectivosRestritasAsDoHorario(idTurma As Integer) As Boolean
        Return [Get](idTurma).DatasSumariosNaoLectivosRestritasAsDoHorario
    End Function

    ''' <summary>
    ''' Forces the next Get to rebuild from current data and current defaults. Removing an id that
    ''' is not cached does nothing.
    ''' </summary>
    Public Sub Remove(idTurma As Integer)
        _ConfigTurma.Remove(idTurma)
    End Sub

    ''' <summary>
    ''' Fetches the raw extra-data string once and parses both config sections and both existence
    ''' checks from that same string, so all four values come from one read.
    ''' </summary>
    Private Function Add(idTurma As Integer) As SessionHelperConfigsTurma
        Dim srv = InovarServices.DadosExtraTurmaFactory.GetService(Me._appItem)
        Dim dadosExtra As String = srv.GetDadosExtraRaw(idTurma)
        Return Me.Monta(
            config:=srv.[Get](Of InovarDal.DataStructRegular.ConfigTurmaAvaliacao)(dadosExtra),
            configS:=srv.[Get](Of InovarDal.DataStructRegular.ConfigTurmaSumario)(dadosExtra),
            temAvaliacoes:=srv.Exists(dadosExtra, InovarServices.IDadosExtraTurmaService.Key.Avaliacoes),
            temSumarios:=srv.Exists(dadosExtra, InovarServices.IDadosExtraTurmaService.Key.Sumarios))
    End Function

    ''' <summary>
    ''' The nine dates are always copied from the evaluation config, but each flag depends on its
    ''' section being present. For example, with temSumarios False, CalculaAulasPelosSumarios and
    ''' the restricted-dates flag come from the defaults, whatever configS holds.
    ''' </summary>
    Private Function Monta(config As InovarDal.DataStructRegular.ConfigTurmaAvaliacao, configS As InovarDal.DataStructRegular.ConfigTurmaSumario, temAvaliacoes As Boolean, temSumarios As Boolean) As SessionHelperConfigsTurma
        Return New SessionHelperConfigsTurma With {
            .Inicio1P = config.Inicio1P,
            .Inicio2P = config.Inicio2P,
            .Inicio3P = config.Inicio3P,
            .Fim1P = config.Fim1P,
            .Fim2P = config.Fim2P,
            .Fim3P = config.Fim3P,
            .Intercalar1P = config.Intercalar1P,
            .Intercalar2P = config.Intercalar2P,
            .Intercalar3P = config.Intercalar3P,
            .UtilizaPropostas = If(temAvaliacoes, config.UsaProposta, Me._propostasPorOmissao),
            .CalculaAulasPelosSumarios = If(temSumarios, configS.CalculaAulasPelosSumarios, Me._calculaAulasPorOmissao),
            .DatasSumariosNaoLectivosRestritasAsDoHorario = If(temSumarios, configS.SumarioNaoLectivoRestritoAoHorario, Me._datasRestritasPorOmissao)
        }

    End Function

    ''' <summary>
    ''' Returns a range from the start of minPeriodo up to the day before the following period
    ''' starts. For example, with maxPeriodo 2 and period 3 starting on the 10th, the upper bound is
    ''' the 9th.
    ''' </summary>
    Public Function GetDatasMinMaxInicioPRoximoPeriodo(idTurma As Integer, minPeriodo As Integer, maxPeriodo As Integer) As Tuple(Of Date, Date)
        Dim d1Min As Date = Nothing
        Dim d2Max As Date = Nothing
        ' A minPeriodo outside 1 to 3 leaves d1Min as Nothing, which is Date.MinValue. The same
        ' applies to maxPeriodo below.
        Select Case minPeriodo
            Case 1
                d1Min = Me.Inicio1P(idTurma)
            Case 2
                d1Min = Me.Inicio2P(idTurma)
            Case 3
                d1Min = Me.Inicio3P(idTurma)
        End Select
        Select Case maxPeriodo
            Case 1
                d2Max = Me.Inicio2P(idTurma).AddDays(-1)
            Case 2
                d2Max = Me.Inicio3P(idTurma).AddDays(-1)
            Case 3
                ' Period 3 has no following period, so the bound becomes the last day of August in
                ' the year of Fim3P.
                d2Max = New Date(Me.Fim3P(idTurma).Year, 8, 31)
        End Select
        Return New Tuple(Of Date, Date)(d1Min, d2Max)
    End Function

    ''' <summary>
    ''' Unlike the method above, both bounds come straight from the stored start and end dates, so
    ''' the gaps between periods are excluded from the range.
    ''' </summary>
    Public Function GetDatasMinMax(idTurma As Integer, minPeriodo As Integer, maxPeriodo As Integer) As Tuple(Of Date, Date)
        Dim d1Min As Date = Nothing
        Dim d2Max As Date = Nothing
        Select Case minPeriodo
            Case 1
                d1Min = Me.Inicio1P(idTurma)
            Case 2
                d1Min = Me.Inicio2P(idTurma)
            Case 3
                d1Min = Me.Inicio3P(idTurma)
        End Select
        Select Case maxPeriodo
            Case 1
                d2Max = Me.Fim1P(idTurma)
            Case 2
                d2Max = Me.Fim2P(idTurma)
            Case 3
                d2Max = Me.Fim3P(idTurma)
        End Select
        Return New Tuple(Of Date, Date)(d1Min, d2Max)
    End Function

    ''' <summary>
    ''' Sorts a date into a period using only the start dates of periods 2 and 3; Fim dates are
    ''' never read.
    ''' </summary>
    Public Function GetPeriodoParaAtas(idTurma As Integer, data As Date) As Integer

        Dim config = Me.[Get](idTurma)

        ' The time of day is dropped on both sides, so any moment on the day before Inicio2P still
        ' counts as period 1.
        If data.Date < config.Inicio2P.Date Then
            Return 1
        ElseIf data.IsBetween(config.Inicio2P, config.Inicio3P.AddDays(-1)) Then
            Return 2
        Else
            ' Any date that is neither before Inicio2P nor inside the period-2 range lands here,
            ' including dates after Fim3P.
            Return 3
        End If

    End Function

    ''' <summary>
    ''' Reports whether all six start and end dates of the class are set. Loading the class if
    ''' needed is a side effect of the call.
    ''' </summary>
    Public Function IsInicioTermoPeriodosDefinido(idTurma As Integer) As Boolean
        Dim config = Me.[Get](idTurma)
        'datas inicio periodos------------------------------------------------------------

        Dim verificaPeriodosAtivos As Boolean = True

        ' Because verificaPeriodosAtivos is True, each test simply asks whether the date equals
        ' Nothing (Date.MinValue). The first such date returns False, and the intercalar dates are
        ' not checked.
        If verificaPeriodosAtivos = (config.Inicio1P = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (config.Fim1P = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (config.Inicio2P = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (config.Fim2P = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (config.Inicio3P = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (config.Fim3P = Nothing) Then
            Return False
        Else
            Return True
        End If

    End Function


End Class

''' <summary>
''' Per-class snapshot built by Monta, which overwrites all nine dates, so the 1900 initial values
''' only remain on instances created elsewhere.
''' </summary>
Public Class SessionHelperConfigsTurma
    Public Property UtilizaPropostas As Boolean
    Public Property Inicio1P As New DateTime(1900, 1, 1)
    Public Property Inicio2P As New DateTime(1900, 1, 1)
    Public Property Inicio3P As New DateTime(1900, 1, 1)
    Public Property Fim1P As New DateTime(1900, 1, 1)
    Public Property Fim2P As New DateTime(1900, 1, 1)
    Public Property Fim3P As New DateTime(1900, 1, 1)
    Public Property Intercalar1P As New DateTime(1900, 1, 1)
    Public Property Intercalar2P As New DateTime(1900, 1, 1)
    Public Property Intercalar3P As New DateTime(1900, 1, 1)
    Public Property DatasSumariosNaoLectivosRestritasAsDoHorario As Boolean
    Public Property CalculaAulasPelosSumarios As Boolean
End Class

''' <summary>
''' School-year settings with the dates of three periods and an active period whose number and two
''' text forms are kept side by side.
''' </summary>
Public Class SessionHelperAnoLectivoProfissional
    Public Property ConfigBloquearNotasPelaAssiduidade As Boolean
    Public Property ConfigValorMinimoAssiduidadeParaNotas As Double
    Public Property ConfigValorMaximoFaltasParaNotas As Double

    Public Property AnoLectivoInteiro As Integer
    Public Property AnoLectivoTexto As String

    Public Property AnoLectivoInicio1Periodo As Date
    Public Property AnoLectivoFim1Periodo As Date

    Public Property AnoLectivoInicio2Periodo As Date
    Public Property AnoLectivoFim2Periodo As Date

    Public Property AnoLectivoInicio3Periodo As Date
    Public Property AnoLectivoFim3Periodo As Date

    Public Property ID As Integer

    Public Property DisponivelParaConsulta As Boolean

    Private _AnoLectivoPeriodoActivo As Integer
    ''' <summary>
    ''' Setting the number recomputes both text fields, so the texts always follow the last value
    ''' assigned here.
    ''' </summary>
    Public Property AnoLectivoPeriodoActivo As Integer
        Get
            Return Me._AnoLectivoPeriodoActivo
        End Get
        Set(value As Integer)
            Me._AnoLectivoPeriodoActivo = value
            Me._AnoLectivoPeriodoActivoTexto_ComPonto = UiExtensions.toStringPeriodo(value)
            ' The second text is the first one with every ".º" replaced by "º", so the two differ
            ' only in that dot.
            Me._AnoLectivoPeriodoActivoTexto = Me._AnoLectivoPeriodoActivoTexto_ComPonto.Replace(".º", "º")
        End Set
    End Property

    Private _AnoLectivoPeriodoActivoTexto As String
    Public ReadOnly Property AnoLectivoPeriodoActivoTexto As String
        Get
            Return Me._AnoLectivoPeriodoActivoTexto
        End Get
    End Property

    Private _AnoLectivoPeriodoActivoTexto_ComPonto As String
    Public ReadOnly Property AnoLectivoPeriodoActivoTexto_ComPonto As String
        Get
            Return Me._AnoLectivoPeriodoActivoTexto_ComPonto
        End Get
    End Property

    ''' <summary>
    ''' Overwrites both text fields from the session's school year without touching the period
    ''' number. Setting AnoLectivoPeriodoActivo afterwards replaces these texts again.
    ''' </summary>
    Public Sub Implementa(sess As SessionHelper)
        Me._AnoLectivoPeriodoActivoTexto_ComPonto = sess.AnoLectivo.Periodo
        Me._AnoLectivoPeriodoActivoTexto = sess.AnoLectivo.PeriodoTexto
    End Sub


    ''' <summary>
    ''' Same check as the per-class version: it returns False as soon as any of the six dates equals
    ''' Date.MinValue.
    ''' </summary>
    Public Function IsInicioTermoPeriodosDefinido() As Boolean
        'datas inicio periodos------------------------------------------------------------

        Dim verificaPeriodosAtivos As Boolean = True

        If verificaPeriodosAtivos = (AnoLectivoInicio1Periodo = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (AnoLectivoFim1Periodo = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (AnoLectivoInicio2Periodo = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (AnoLectivoFim2Periodo = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (AnoLectivoInicio3Periodo = Nothing) Then
            Return False
        ElseIf verificaPeriodosAtivos = (AnoLectivoFim3Periodo = Nothing) Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Reads the backing field. A period of 0 or any value above 3 returns Nothing, which is
    ''' Date.MinValue.
    ''' </summary>
    Public Function InicioPeridoAtivo() As Date
        Select Case _AnoLectivoPeriodoActivo
            Case 1
                Return AnoLectivoInicio1Periodo
            Case 2
                Return AnoLectivoInicio2Periodo
            Case 3
                Return AnoLectivoInicio3Periodo
            Case Else
                Return Nothing
        End Select
    End Function
    ''' <summary>
    ''' Mirrors InicioPeridoAtivo and uses end dates, with the same Date.MinValue result for values
    ''' outside 1 to 3.
    ''' </summary>
    Public Function FimPeridoAtivo() As Date
        Select Case _AnoLectivoPeriodoActivo
            Case 1
                Return AnoLectivoFim1Periodo
            Case 2
                Return AnoLectivoFim2Periodo
            Case 3
                Return AnoLectivoFim3Periodo
            Case Else
                Return Nothing
        End Select
    End Function
End Class

Public Class SessionHelperDadosTemporarios
    Public Property GrelhaTemposSelecionada As String

End Class

''' <summary>
''' Shared accessors over the current user's ASP.NET session, so every value is per user and not per
''' instance.
''' </summary>
Public Class SessionHelperGraficosTelerik

    ''' <summary>
    ''' Needs HttpContext.Current with session state available. Outside a request there is no
    ''' session to read or write.
    ''' </summary>
    Private Shared Property SessionGet(key As String) As Object
        Get
            Return Web.HttpContext.Current.Session(key)
        End Get
        Set(value As Object)
            Web.HttpContext.Current.Session(key) = value
        End Set
    End Property

    Public Class DataSourceItem
        Public Property DataFileds As Double()
        Public Property NameField As String
        Public Property SerieName As String
        Public Property ColorField As String

        ''' <summary>
        ''' Treats an item as empty when it has no values or when its values add up to zero. For
        ''' example, {2, -2} counts as empty. DataFileds must be set before calling this.
        ''' </summary>
        Public Function IsEmpty() As Boolean
            If Me.DataFileds.Count() <> 0 Then
                Return Me.DataFileds.Sum(Function(x) x) = 0
            End If
            Return True
        End Function

        Public Sub New(nameField As String, serieName As String, dataFileds() As Double, colorField As String)
            Me.DataFileds = dataFileds
            Me.NameField = nameField
            Me.ColorField = colorField
            Me.SerieName = serieName
        End Sub
    End Class


    ''' <summary>
    ''' Bars is 1, so the following members are 2, 3 and 4 in order.
    ''' </summary>
    Public Enum ChartType
        Bars = 1
        Pie
        StackedBars
        Line
    End Enum

    ''' <summary>
    ''' When nothing is stored, the getter returns a new list that is not saved. Items added to it
    ''' are lost unless the list is assigned back.
    ''' </summary>
    Public Shared Property DataSource As List(Of DataSourceItem)
        Get
            If SessionGet("current_Session_DataSource") Is Nothing Then
                Return New List(Of DataSourceItem)
            End If
            Return DirectCast(SessionGet("current_Session_DataSource"), List(Of DataSourceItem))
        End Get
        Set(value As List(Of DataSourceItem))
            SessionGet("current_Session_DataSource") = value
        End Set
    End Property

    ''' <summary>
    ''' Stored boxed, and unboxed with DirectCast. An unset key reads as 0.
    ''' </summary>
    Public Shared Property CurrentChartEscala As Integer
        Get
            If SessionGet("current_Session_Escala") Is Nothing Then
                Return 0
            End If
            Return DirectCast(SessionGet("current_Session_Escala"), Integer)
        End Get
        Set(value As Integer)
            SessionGet("current_Session_Escala") = value
        End Set
    End Property


    Public Shared Property CurrentChartStream As Byte()
        Get
            If SessionGet("current_Session_CurrentChartStream") Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(SessionGet("current_Session_CurrentChartStream"), Byte())
        End Get
        Set(value As Byte())
            SessionGet("current_Session_CurrentChartStream") = value
        End Set
    End Property

    Public Shared Property DisciplinaTurmaBasico As List(Of InovarServices.StudentsBox.LinhaQuadroEstatisticaDiscipline)
        Get
            If SessionGet("current_Session_DisciplinaTurmaBasico") Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(SessionGet("current_Session_DisciplinaTurmaBasico"), List(Of InovarServices.StudentsBox.LinhaQuadroEstatisticaDiscipline))
        End Get
        Set(value As List(Of InovarServices.StudentsBox.LinhaQuadroEstatisticaDiscipline))
            SessionGet("current_Session_DisciplinaTurmaBasico") = value
        End Set
    End Property

    Public Shared Property DisciplinaTurmaSecundario As List(Of InovarServices.StudentsBox.LinhaQuadroEstatisticaDisciplinaSecundario)
        Get
            If SessionGet("current_Session_TurmaSecundario") Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(SessionGet("current_Session_TurmaSecundario"), List(Of InovarServices.StudentsBox.LinhaQuadroEstatisticaDisciplinaSecundario))
        End Get
        Set(value As List(Of InovarServices.StudentsBox.LinhaQuadroEstatisticaDisciplinaSecundario))
            SessionGet("current_Session_TurmaSecundario") = value
        End Set
    End Property

    Public Shared Property CurrentChartSender As String
        Get
            If SessionGet("current_Session_CurrentChartSender") Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(SessionGet("current_Session_CurrentChartSender"), String)
        End Get
        Set(value As String)
            SessionGet("current_Session_CurrentChartSender") = value
        End Set
    End Property

    Public Shared Property CurrentChartTitle As String
        Get
            If SessionGet("current_Session_CurrentChartTitle") Is Nothing Then
                Return Nothing
            End If
            Return DirectCast(SessionGet("current_Session_CurrentChartTitle"), String)
        End Get
        Set(value As String)
            SessionGet("current_Session_CurrentChartTitle") = value
        End Set
    End Property

    ''' <summary>
    ''' Falls back to Bars only while the key is absent. Once any value has been stored, that value
    ''' is returned as is.
    ''' </summary>
    Public Shared Property SelectedChartType As ChartType
        Get
            If SessionGet("current_Session_SelectedChartType") Is Nothing Then
                Return ChartType.Bars
            End If
            Return DirectCast(SessionGet("current_Session_SelectedChartType"), ChartType)
        End Get
        Set(value As ChartType)
            SessionGet("current_Session_SelectedChartType") = value
        End Set
    End Property

    Public Shared Property ShowLegends As Boolean
        Get
            ' Getter and setter share this exact key, including its space, so any other code
            ' reading it must use the same string.
            If SessionGet("current_Session_ ShowLegends") Is Nothing Then
                Return False
            End If
            Return DirectCast(SessionGet("current_Session_ ShowLegends"), Boolean)
        End Get
        Set(value As Boolean)
            SessionGet("current_Session_ ShowLegends") = value
        End Set
    End Property

    ''' <summary>
    ''' Clears DataSource, the chart bytes, the scale and the chart type. Title and sender become
    ''' empty strings, not Nothing. ShowLegends and both discipline lists keep their values.
    ''' </summary>
    Public Shared Sub Reset()
        DataSource = Nothing
        SelectedChartType = 0
        CurrentChartStream = Nothing
        CurrentChartTitle = ""
        CurrentChartSender = ""
        CurrentChartEscala = 0
    End Sub
End Class
