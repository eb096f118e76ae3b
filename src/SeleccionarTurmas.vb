' Loads a list of classes (turmas) and lets the user narrow it by school and then by school year
' through two combo boxes, showing the result in a grid with a checkbox per row. The full list
' sits in _turmas; the school filter writes _turmasFiltradas, from which the year combo is rebuilt
' and the year filter feeds FillDG. A shared flag stops combo change handlers from running while
' their data sources are rebuilt, because filtering is then called explicitly. Callers read the
' ticked rows back as DTOs through DaTurmasSeleccionadas.
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Shared

Public Class SeleccionarTurmas

    Private _turmas As New List(Of DTOTurmas)
    Private _turmasFiltradas As New List(Of DTOTurmas)
    ''' <summary>
    ''' While True, both SelectedValueChanged handlers do nothing, so rebuilding a combo's items
    ''' does not start a second filtering pass.
    ''' </summary>
    Private _ignoraEventoValueChanged As Boolean = False


#Region "CONSTRUCTORS"
    Public Sub New()
        InitializeComponent()
    End Sub
#End Region

    ''' <summary>
    ''' Chooses which kinds of classes Init asks the service for; by default professional ones are
    ''' included and EFA ones are not, and ApenasRegular turns both off.
    ''' </summary>
    Public Class Config

        Public Sub New()
        End Sub

        Public Property ComProfissional As Boolean = True
        Public Property ComEFA As Boolean = False

        Public Shared Function ApenasRegular() As Config
            Dim result As New Config
            result.ComProfissional = False
            result.ComEFA = False
            Return result
        End Function

    End Class

    Public ReadOnly Property AllTurmas As List(Of DTOTurmas)
        Get
            Return _turmas
        End Get
    End Property


    ''' <summary>
    ''' Row to pre-tick in FillDG, matched on both AppItem_ and PK_Turma; only the tuple overload of
    ''' PopulateForm sets it.
    ''' </summary>
    Private _initialSelectedTurma As Tuple(Of AppItem, Integer)

#Region "POPULATE"

    Public Sub PopulateForm(config As Config)
        Init(config.ComProfissional, config.ComEFA)
    End Sub

    Public Sub PopulateForm()
        Init(True, False)
    End Sub

    Public Sub PopulateFormSemProfissional()
        Init(False, False)
    End Sub

    Public Sub PopulateFormComEFA()
        Init(True, True)
    End Sub

    Public Sub Init(ByVal comProfissional As Boolean, ByVal comEFA As Boolean)
        Dim serviceTurmas = New InovarServices.GLOBAL_.TurmaService
        Dim appConfig As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessionInfo As SessionHelper = SessionHelper.GetFromSession()

        ' When professional classes are excluded the service gets 0 instead of the professional
        ' school year, e.g. PopulateFormSemProfissional passes 0.
        Dim comProfValue As Integer = If(comProfissional, sessionInfo.AnoLectivoProfissional.AnoLectivoInteiro, 0)

        PopulateForm(serviceTurmas.DaListaTurmasParaUtilizador(appConfig.Escola.ID, sessionInfo.AnoLectivo.Inteiro, comProfValue, sessionInfo.User.ID, 0, True, False, False, False, False, appConfig.Config_profissional.AnoCurricular123, comEFA, sessionInfo.AnoLectivo.Inicio1PGlobal, sessionInfo.AnoLectivo.Fim3PGlobal, False, False, False))
    End Sub

#End Region

    Public Sub PopulateForm(ByVal initialSelectedTurma As Tuple(Of AppItem, Integer))
        ' Stored before loading because FillDG reads it while building the rows.
        _initialSelectedTurma = initialSelectedTurma
        PopulateForm()
    End Sub

    Public Sub PopulateForm(ByVal turmasAMostrar As IEnumerable(Of DTOTurmas))

        ' When HasItems is false, _turmas becomes a new empty list and the filters are still
        ' rebuilt.
        If turmasAMostrar.HasItems Then
            _turmas = turmasAMostrar.ToList()
        Else
            _turmas = New List(Of DTOTurmas)()
        End If

        SetFiltroEscolas()

    End Sub

#Region "FILTRAGEM"

    ''' <summary>
    ''' Builds school id to name pairs; when several classes share a school, the first class's name
    ''' is kept.
    ''' </summary>
    Private Sub SetFiltroEscolas()
        Dim filterData As New Dictionary(Of String, String)
        For Each t In _turmas
            Dim key As String = t.FK_EscolaAgrupamento.ToString()
            If Not filterData.ContainsKey(key) Then
                filterData.Add(key, t.NomeEscola)
            End If
        Next
        _ignoraEventoValueChanged = True
        Filtros_SetDataSource(cbxEscolas, filterData, "<Escola>", True)
        FiltrarPorEscola()
        _ignoraEventoValueChanged = False
    End Sub

    Private Sub SetFiltroAnos()
        Dim filterData As New Dictionary(Of String, String)
        ' Years are ordered by FK_Ano and passed with autoSort False, so the combo keeps that
        ' order rather than sorting by name.
        For Each t In _turmasFiltradas.OrderBy(Function(x) x.FK_Ano)
            If Not filterData.ContainsKey(t.AnoEscolar) Then
                filterData.Add(t.AnoEscolar, t.AnoEscolar)
            End If
        Next
        _ignoraEventoValueChanged = True
        Filtros_SetDataSource(cbxAnos, filterData, "<Ano>", False)

        FiltrarPorAnos()
        _ignoraEventoValueChanged = False
    End Sub

    Private Sub cbxEscolas_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxEscolas.SelectedValueChanged
        If Not _ignoraEventoValueChanged Then
            If cbxEscolas.SkipSelectedValueChanged(Of String)(False) = False Then FiltrarPorEscola()
        End If
    End Sub

    Private Sub FiltrarPorEscola()
        Dim data As New List(Of DTOTurmas)(_turmas)
        ' Works on a copy, and the result is kept so the year combo offers only years found in the
        ' selected school.
        _turmasFiltradas = FiltrarPorComboBox(data, cbxEscolas, Function(x) x.FK_EscolaAgrupamento.ToString() = cbxEscolas.SelectedValue.ToString())

        SetFiltroAnos()
    End Sub

    Private Sub cbxAnos_SelectedValueChanged(sender As Object, e As EventArgs) Handles cbxAnos.SelectedValueChanged
        If Not _ignoraEventoValueChanged Then
            If cbxAnos.SkipSelectedValueChanged(Of String)(False) = False Then FiltrarPorAnos()
        End If
    End Sub

    Private Sub FiltrarPorAnos()
        Dim data As New List(Of DTOTurmas)(_turmasFiltradas)
        ' The year filter result goes only to the grid, so choosing another year filters again
        ' from the whole school selection.
        data = FiltrarPorComboBox(data, cbxAnos, Function(x) x.AnoEscolar = cbxAnos.SelectedValue.ToString())

        FillDG(data)
    End Sub

    Private Sub FillDG(ByVal turmas As IEnumerable(Of DTOTurmas))
        Me.dgvTurmas.Rows.Clear()

        For Each t In turmas
            Dim selectedTurma As Boolean = False
            If _initialSelectedTurma IsNot Nothing Then
                ' Only the row matching both parts of the initial tuple starts ticked; every other
                ' row starts unticked.
                selectedTurma = (t.AppItem_ = _initialSelectedTurma.Item1 AndAlso t.PK_Turma = _initialSelectedTurma.Item2)
            End If
            Me.dgvTurmas.Rows.Add({t.NomeAnoEscolarFinal, t.NomeTurma, selectedTurma})
            ' The DTO is kept on the row so DaTurmasSeleccionadas can return it without a lookup.
            dgvTurmas.LastRow.Tag = t
        Next
        Me.dgvTurmas.Update()

        ' Centres the select-all checkbox over the checkbox column, e.g. grid X 10, columns 100
        ' and 150, checkbox column 60, checkbox 20 gives 10+100+150+30-10+5 = 285.
        Dim xBtn As Integer = dgvTurmas.Location.X + dgcAno.Width + dgcTurma.Width + CInt(dgtchkImprimeTurma.Width / 2) - CInt(chkBoxSelecionarTodos.Size.Width / 2) + 5
        Dim yBtn As Integer = chkBoxSelecionarTodos.Location.Y
        chkBoxSelecionarTodos.Location = New Point(xBtn, yBtn)
    End Sub

    Public Function DaTurmasSeleccionadas() As List(Of DTOTurmas)
        Dim res As New List(Of DTOTurmas)

        For Each row As DataGridViewRow In dgvTurmas.Rows
            Dim imprime As Object = row.Cells(dgtchkImprimeTurma.Index).Value
            ' A cell whose value is Nothing counts as unticked.
            If imprime IsNot Nothing AndAlso CBool(imprime) = True Then
                Dim t As DTOTurmas = CType(row.Tag, DTOTurmas)
                res.Add(t)
            End If
        Next

        Return res
    End Function

    Public Sub UnCheckAll()
        ' The grid is hidden while each row's checkbox is cleared, then shown and refreshed.
        Me.dgvTurmas.Visible = False
        For Each row As DataGridViewRow In dgvTurmas.Rows
            row.Cells(dgtchkImprimeTurma.Index).Value = False
        Next
        Me.dgvTurmas.Visible = True
        Me.dgvTurmas.Update()
    End Sub

    Private Sub chkBoxSelecionarTodos_CheckedChanged(sender As Object, e As EventArgs) Handles chkBoxSelecionarTodos.CheckedChanged
        Dim seleccioneEsta As Boolean = chkBoxSelecionarTodos.Checked
        Me.dgvTurmas.Visible = False

        For Each row As DataGridViewRow In dgvTurmas.Rows
            ' Every row takes the header checkbox's state, so ticking it selects all rows
            ' currently shown by the filters.
            row.Cells(dgtchkImprimeTurma.Name).Value = seleccioneEsta
        Next

        Me.dgvTurmas.Visible = True
        Me.dgvTurmas.Update()
    End Sub

    Private Sub Filtros_SetDataSource(ByVal cmb As ComboBox, ByVal source As Dictionary(Of String, String), Optional ByVal allRecordsText As String = "", Optional ByVal autoSort As Boolean = True)
        ' Read before rebinding so the user's choice survives when the new items still contain
        ' that key.
        Dim previousSelectedValue = cmb.SelectedValue

        Dim lst As List(Of KeyValuePair(Of String, String))
        If autoSort Then
            lst = source.OrderBy(Function(x) x.Value).ToList()
        Else
            lst = source.ToList()
        End If

        If Not String.IsNullOrEmpty(allRecordsText) Then
            ' The "-1" key is the all-records entry; FiltrarPorComboBox treats it as no filter.
            lst.Insert(0, New KeyValuePair(Of String, String)("-1", allRecordsText))
        End If

        cmb.SetDataSource(lst, "Key", "Value")
        cmb.TrySetAutoDropDownWidthAccurate(Of KeyValuePair(Of String, String))(0)

        If previousSelectedValue IsNot Nothing Then
            cmb.SelectedValue = previousSelectedValue
        End If

        ' If the old value is absent, e.g. school "7" after the list no longer has it, the first
        ' entry is chosen, which is the all-records entry when a caption was given.
        If cmb.SelectedValue Is Nothing Then cmb.SelectedIndex = 0

    End Sub

    Private Function FiltrarPorComboBox(ByVal turmas As List(Of DTOTurmas), ByVal cmb As ComboBox, ByVal wherePredicate As Func(Of DTOTurmas, Boolean)) As List(Of DTOTurmas)
        ' With no selection or "-1" the same list instance is returned unchanged, which is why
        ' callers pass a copy.
        If cmb.SelectedValue Is Nothing OrElse cmb.SelectedValue.ToString() = "-1" Then
            Return turmas
        Else
            Return turmas.Where(wherePredicate).ToList()
        End If
    End Function

    Private Sub Clear()
        ' Both combos get only their placeholder entry and the grid is emptied; the flag keeps the
        ' handlers from filtering the empty data.
        Dim filterData As New Dictionary(Of String, String)

        _ignoraEventoValueChanged = True
        Filtros_SetDataSource(cbxEscolas, filterData, "<Escola>", True)
        Filtros_SetDataSource(cbxAnos, filterData, "<Ano>", True)
        _ignoraEventoValueChanged = False

        FillDG(New List(Of DTOTurmas))
    End Sub


#End Region

End Class
