' Lets the user pick a class through three cascading combo boxes: school, then school year, then
' class. Data flows from PopulateForm through SetFiltroEscolas, FiltrarPorEscola, SetFiltroAnos
' and FiltrarPorAnos to FillTurmasFiltradas, which reports the chosen class to the caller's
' callback. Each filter step starts from the output of the step before it, so changing the school
' rebuilds both the year list and the class list. The _ignoraEventoValueChanged flag is raised
' around programmatic data-source changes, so the change handlers do not re-run the cascade while
' it is already running.
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.GLOBAL_

Public Class SeleccionarTurma
    Inherits InovarMais.Core.Web.UserControlBase

    ''' <summary>
    ''' Full list of classes set by PopulateForm. The school filter always starts from this list.
    ''' </summary>
    Private _turmas As New List(Of DTOTurmas)
    ''' <summary>
    ''' Classes left after the school filter. The year filter reads this list but never overwrites
    ''' it.
    ''' </summary>
    Private _turmasFiltradas As New List(Of DTOTurmas)
    ''' <summary>
    ''' While True, the three change handlers exit at once.
    ''' </summary>
    Private _ignoraEventoValueChanged As Boolean = False
    ''' <summary>
    ''' Callback supplied by PopulateForm. It receives Nothing instead of a placeholder row.
    ''' </summary>
    Private _onSelectedTurmaChanged As Action(Of DTOTurmas)

    ''' <summary>
    ''' Loads the classes for the current school, school year, vocational year and user. It drops
    ''' those whose FK_Ano CursoLivreService reports as curso livre, then hands the rest to the
    ''' other overload.
    ''' </summary>
    Public Sub PopulateForm(ByVal onSelectedTurmaChanged As Action(Of DTOTurmas))
        Dim serviceTurma As New TurmaService
        Dim applicationHelper = Global.EnsinoBasico.ApplicationHelper.GetFromApplication()
        Dim sessionHelper = Global.EnsinoBasico.SessionHelper.GetFromSession()
        Dim listaTurmas = serviceTurma.DaListaTurmasParaUtilizador(applicationHelper.Escola.ID, sessionHelper.AnoLectivo.Inteiro, sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro, sessionHelper.User.ID, 0, True, False, False, False, False, applicationHelper.Config_profissional.AnoCurricular123)

        listaTurmas = listaTurmas.Where(Function(x) CursoLivreService.IsCursoLivreByIdAno(x.FK_Ano) = False).ToList

        PopulateForm(onSelectedTurmaChanged, listaTurmas)
    End Sub

    Public Sub PopulateForm(ByVal onSelectedTurmaChanged As Action(Of DTOTurmas), _
                            ByVal turmasAMostrar As IEnumerable(Of DTOTurmas))
        _onSelectedTurmaChanged = onSelectedTurmaChanged
        ' An input with no items becomes a new empty list, so the filters always get a list.
        If turmasAMostrar.HasItems Then
            _turmas = turmasAMostrar.ToList
        Else
            _turmas = New List(Of DTOTurmas)
        End If
        SetFiltroEscolas()
    End Sub

    Private Sub SetFiltroEscolas()
        ' Keyed by the school id as text. The first NomeEscola seen for an id is kept, and later
        ' duplicates are ignored.
        Dim dict As New Dictionary(Of String, String)
        For Each item In _turmas
            Dim key = item.FK_EscolaAgrupamento.ToString
            If dict.ContainsKey(key) = False Then
                dict.Add(key, item.NomeEscola)
            End If
        Next
        _ignoraEventoValueChanged = True
        Filtros_SetDataSource(cbxEscolas, dict, "<Escola>")
        FiltrarPorEscola()
        _ignoraEventoValueChanged = False
    End Sub

    Private Sub SetFiltroAnos()
        Dim dict As New Dictionary(Of String, String)
        ' Ordered by FK_Ano, and autoSort is False below, so the years keep curriculum order
        ' rather than alphabetical order.
        For Each item In _turmasFiltradas.OrderBy(Function(x) x.FK_Ano)
            Dim key = item.AnoEscolar
            If dict.ContainsKey(key) = False Then
                dict.Add(key, item.AnoEscolar)
            End If
        Next
        _ignoraEventoValueChanged = True
        Filtros_SetDataSource(cbxAnos, dict, "<Ano>", False)
        FiltrarPorAnos()
        _ignoraEventoValueChanged = False
    End Sub


    Private Sub cbxEscolas_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxEscolas.SelectedValueChanged
        If _ignoraEventoValueChanged Then Exit Sub

        If True = SkipSelectedValueChanged(Of String)(cbxEscolas, False) Then Exit Sub

        FiltrarPorEscola()
    End Sub

    Private Sub FiltrarPorEscola()
        Dim turmasFiltradas = New List(Of DTOTurmas)(_turmas)
        ' A selected value of "-1" (the "<Escola>" entry) or Nothing keeps every class.
        _turmasFiltradas = FiltrarPorComboBox(turmasFiltradas, cbxEscolas, Function(x As DTOTurmas) x.FK_EscolaAgrupamento.ToString = cbxEscolas.SelectedValue.ToString())

        SetFiltroAnos()
    End Sub

    Private Sub cbxAnos_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbxAnos.SelectedValueChanged
        If _ignoraEventoValueChanged Then Exit Sub
        If True = SkipSelectedValueChanged(Of String)(cbxAnos, False) Then Exit Sub
        FiltrarPorAnos()
    End Sub

    Private Sub FiltrarPorAnos()

        Dim turmasFiltradas = New List(Of DTOTurmas)(_turmasFiltradas)
        ' The result is not stored, so each change of year filters again from the full
        ' school-filtered list.
        turmasFiltradas = FiltrarPorComboBox(turmasFiltradas, cbxAnos, Function(x As DTOTurmas) x.AnoEscolar = cbxAnos.SelectedValue.ToString())

        FillTurmasFiltradas(turmasFiltradas)
    End Sub

    Private Sub FillTurmasFiltradas(ByVal turmas As IEnumerable(Of DTOTurmas))
        Dim lst As New List(Of DTOTurmas)(turmas)
        ' The placeholder is added only when there is a real choice. With one class, that class is
        ' reported straight away. With three classes, a "<Turma>" row with id -99 goes first, so
        ' Nothing is reported.
        If lst.Count > 1 Then
            lst.Insert(0, New DTOTurmas(-99, "<Turma>"))
        End If
        _ignoraEventoValueChanged = True
        cmbTurmas.DataSource = lst
        cmbTurmas.DisplayMember = "NomeTurmaComNomeAnoEscolar"
        _ignoraEventoValueChanged = False
        If lst.Any Then
            RaiseOnSelectedTurmaChanged(lst.First)
        Else
            RaiseOnSelectedTurmaChanged(Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds a combo from key/value pairs, with an optional "all" entry keyed "-1" at the top,
    ''' then tries to keep the previous selection by value.
    ''' </summary>
    Private Sub Filtros_SetDataSource(ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, _
                                      ByVal source As Dictionary(Of String, String), _
                                      Optional ByVal allRecordsText As String = "", _
                                      Optional autoSort As Boolean = True)

        'Guarda valor actual
        Dim value = cmb.SelectedValue

        Dim lst As List(Of KeyValuePair(Of String, String))

        If autoSort Then
            lst = (From x In source Order By x.Value Ascending).ToList
        Else
            lst = (From x In source).ToList
        End If


        If String.IsNullOrEmpty(allRecordsText) = False Then
            lst.Insert(0, New KeyValuePair(Of String, String)("-1", allRecordsText))
        End If

        cmb.SetDataSource(lst, "Key", "Value")
        cmb.TrySetAutoDropDownWidthAccurate(Of KeyValuePair(Of String, String))(0)

        'Reset valor
        If value Is Nothing = False Then cmb.SelectedValue = value

        ' When the earlier value is not in the new list, the first item is selected, which is the
        ' "all" entry when one was added.
        If cmb.SelectedValue Is Nothing Then cmb.SelectedIndex = 0

    End Sub

    Private Function FiltrarPorComboBox(ByVal turmas As List(Of DTOTurmas), _
                                        ByVal cmb As Gizmox.WebGUI.Forms.ComboBox, _
                                        ByVal wherePredicate As Func(Of DTOTurmas, Boolean)) As List(Of DTOTurmas)

        ' Nothing or "-1" means no filter applies, and the same list is returned.
        If cmb.SelectedValue Is Nothing OrElse cmb.SelectedValue.ToString() = "-1" Then
            Return turmas
        Else
            Return (From x In turmas Where wherePredicate(x)).ToList
        End If

    End Function

    ''' <summary>
    ''' Resets both filters so only their "all" entries remain, then reports that no class is
    ''' selected.
    ''' </summary>
    Private Sub Clear()
        Dim emptyDict As New Dictionary(Of String, String)
        _ignoraEventoValueChanged = True
        Filtros_SetDataSource(cbxEscolas, emptyDict, "<Escola>")
        Filtros_SetDataSource(cbxAnos, emptyDict, "<Ano>")
        _ignoraEventoValueChanged = False

        FillTurmasFiltradas(New List(Of DTOTurmas))
    End Sub

    Private Sub cmbTurmas_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTurmas.SelectedIndexChanged
        If _ignoraEventoValueChanged Then Exit Sub
        Dim newValue = CType(cmbTurmas.SelectedItem, DTOTurmas)
        RaiseOnSelectedTurmaChanged(newValue)
    End Sub

    Private Sub RaiseOnSelectedTurmaChanged(ByVal t As DTOTurmas)
        If _onSelectedTurmaChanged IsNot Nothing Then
            ' Placeholder rows such as the -99 "<Turma>" entry have no real key, so they are
            ' reported as Nothing.
            If t Is Nothing OrElse t.PK_Turma <= 0 Then
                _onSelectedTurmaChanged.Invoke(Nothing)
            Else
                _onSelectedTurmaChanged.Invoke(t)
            End If
        End If
    End Sub

End Class
