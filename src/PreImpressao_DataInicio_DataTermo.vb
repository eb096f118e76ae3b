' A pre-print control where the user picks a start and an end date, which are checked and then
' copied into the print options. OpcionalMethod sets the allowed range and the starting dates,
' using TypedParams or the session's school year. Load then places those starting dates in the
' pickers, so OpcionalMethod must run before Load for its dates to appear. BadDataOn checks the
' dates either against the school year's global period limits or against `_minDate`/`_maxDate`.
' Through the bus, the control disables its date group when an `OpcoesAlteradas` message reports
' all options selected, and it publishes `DatasAlteradas` whenever either picker changes.
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Bus
Public Class PreImpressao_DataInicio_DataTermo
    Inherits UserControlBase
    Implements ImPrePrintable, InovarMais.Core.Bus.IHandle(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas)

    Private _setDefaultDates As Boolean = True

    Private _validateMinMaxDates As Boolean = True

    Private _todasSelecionadas As Boolean = False

    Private _validateMinMaxDatesPeloAnoLetivo As Boolean = True
    Private _minDate As Date
    Private _maxDate As Date
    ''' <summary>
    ''' Both default to Now, so the pickers show the current moment if OpcionalMethod is never
    ''' called.
    ''' </summary>
    Private _startDate As Date = Now
    Private _endDate As Date = Now

    Public Function BadDataOn() As List(Of String) Implements ImPrePrintable.BadDataOn
        Dim res As New List(Of String)

        ' This check compares full values, including the time of day, while the range checks below
        ' compare only the `.Date` part.
        If dtpInicio.Value > dtpTermo.Value Then
            res.Add("A data de início não pode ser maior do que a data de termo")
        End If

        ' With this off, or with all options selected, only the start-after-end check is reported.
        If Not _validateMinMaxDates OrElse _todasSelecionadas Then
            Return res
        End If

        ' The school-year path checks one side of each picker only: the start against the first
        ' period's start, and the end against the third period's end. The other path requires both
        ' pickers to fall within `_minDate`..`_maxDate`.
        If _validateMinMaxDatesPeloAnoLetivo Then
            Dim AnoLectivo = SessionHelper.GetFromSession()

            If dtpInicio.Value.Date < AnoLectivo.AnoLectivo.Inicio1PGlobal.Date Then
                res.Add($"A data de início não pode ser menor que a do 1º {Resources.Lang.Periodo.ToLower}.")
            End If

            If dtpTermo.Value.Date > AnoLectivo.AnoLectivo.Fim3PGlobal.Date Then
                res.Add($"A data de termo não pode ser maior que a do 3º {Resources.Lang.Periodo.ToLower}.")
            End If

        Else
            If Not dtpInicio.Value.Date.IsBetween(_minDate.Date, _maxDate.Date) Then
                res.Add("A data de início deve estar entre {0} e {1}.".FormatWith(_minDate.To_ddmmyyyy_ZeroPadded, _maxDate.To_ddmmyyyy_ZeroPadded))
            End If
            If Not dtpTermo.Value.Date.IsBetween(_minDate.Date, _maxDate.Date) Then
                res.Add("A data de termo deve estar entre {0} e {1}.".FormatWith(_minDate.To_ddmmyyyy_ZeroPadded, _maxDate.To_ddmmyyyy_ZeroPadded))
            End If
        End If

        Return res
    End Function

    Public Sub Print(ByRef opcoes As PrePrintDTO) Implements ImPrePrintable.Print
        opcoes.DataInicio = dtpInicio.Value
        opcoes.DataTermo = dtpTermo.Value
    End Sub

    Private Sub PreImpressao_DataInicio_DataTermo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Registering here means React only starts receiving `OpcoesAlteradas` messages once the
        ' control has loaded.
        Bus.Register(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas)(Me)

        ' Setting the pickers here can fire their ValueChanged handlers, which publish
        ' `DatasAlteradas` with these initial values.
        dtpInicio.Value = _startDate
        dtpTermo.Value = _endDate

    End Sub

    Public Sub OpcionalMethod(param() As Object) Implements ImPrePrintable.OpcionalMethod
        Dim ValidateParams As TypedParams = Nothing

        ' If the argument is missing or empty, or its first element is not a TypedParams,
        ' ValidateParams stays Nothing and the school-year defaults below are used.
        If param IsNot Nothing AndAlso param.Length > 0 Then
            ValidateParams = TryCast(param(0), TypedParams)
        End If
        Dim AnoLectivo = SessionHelper.GetFromSession

        If ValidateParams Is Nothing Then
            _minDate = AnoLectivo.AnoLectivo.Inicio1PGlobal
            _maxDate = AnoLectivo.AnoLectivo.Fim3PGlobal
            _startDate = _minDate
            ' The end date is the earlier of the third period's end and now, so while the year is
            ' still running the end date is today.
            _endDate = {_maxDate, Now}.Min
            _validateMinMaxDatesPeloAnoLetivo = True
            _validateMinMaxDates = True

            Exit Sub
        End If

        ' When this is False, BadDataOn reports only the start-after-end error.
        _validateMinMaxDates = ValidateParams.ValidateMinMaxDates

        _minDate = If(ValidateParams.MinDate.HasValue, ValidateParams.MinDate.Value, AnoLectivo.AnoLectivo.Inicio1PGlobal)
        _maxDate = If(ValidateParams.MaxDate.HasValue, ValidateParams.MaxDate.Value, AnoLectivo.AnoLectivo.Fim3PGlobal)

        _startDate = If(ValidateParams.StartDate.HasValue, ValidateParams.StartDate.Value, AnoLectivo.AnoLectivo.Inicio1PGlobal)
        _endDate = If(ValidateParams.EndDate.HasValue, ValidateParams.EndDate.Value, {AnoLectivo.AnoLectivo.Fim3PGlobal, Now}.Min)
        ' School-year validation is used only when neither bound is supplied. Giving either bound
        ' switches BadDataOn to the `_minDate`/`_maxDate` check, and the missing bound is filled
        ' from the school year.
        _validateMinMaxDatesPeloAnoLetivo = Not ValidateParams.MinDate.HasValue AndAlso Not ValidateParams.MaxDate.HasValue
    End Sub

    ''' <summary>
    ''' Encapsula os parâmetros desde controlo
    ''' </summary>
    Public Class TypedParams
        Public Property MinDate As Date?
        Public Property MaxDate As Date?

        Public Property StartDate As Date?
        Public Property EndDate As Date?

        Public Property ValidateMinMaxDates As Boolean = True
    End Class

    Public ReadOnly Property Identity As String Implements IHandle(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas).Identity
        Get
            Return SessionId
        End Get
    End Property

    Public Sub React(message As PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas) Implements IHandle(Of PreImpressao_TodasDisciplinasEModulos.OpcoesAlteradas).React
        ' These two settings work together: while all options are selected the pickers cannot be
        ' edited, and BadDataOn skips the range checks.
        gb.Enabled = Not message.Todas
        _todasSelecionadas = message.Todas
    End Sub

    ''' <summary>
    ''' Bus message carrying the sender's session id and both picker values.
    ''' </summary>
    Public Class DatasAlteradas
        Inherits MessageBase

        Private _DataInicio As Date
        Public ReadOnly Property DataInicio() As Date
            Get
                Return _DataInicio
            End Get
        End Property

        Private _DataFim As Date
        Public ReadOnly Property DataFim() As Date
            Get
                Return _DataFim
            End Get
        End Property
        Public Sub New(source As String, DI As Date, DT As Date)
            MyBase.New(source)
            _DataInicio = DI
            _DataFim = DT
        End Sub

    End Class

    ''' <summary>
    ''' Each handler publishes both current values, so subscribers get the full pair whichever
    ''' picker changed. The design-mode guard stops publishing inside the designer.
    ''' </summary>
    Private Sub dtpInicio_ValueChanged(sender As Object, e As EventArgs) Handles dtpInicio.ValueChanged
        If Not IsInDesignMode Then
            Bus.Publish(New PreImpressao_DataInicio_DataTermo.DatasAlteradas(SessionId, dtpInicio.Value, dtpTermo.Value))
        End If
    End Sub

    Private Sub dtpTermo_ValueChanged(sender As Object, e As EventArgs) Handles dtpTermo.ValueChanged
        If Not IsInDesignMode Then
            Bus.Publish(New PreImpressao_DataInicio_DataTermo.DatasAlteradas(SessionId, dtpInicio.Value, dtpTermo.Value))
        End If
    End Sub
End Class
