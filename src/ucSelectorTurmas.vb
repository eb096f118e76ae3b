' A user control that lets the user pick classes through three cascading check-box grids: teaching
' level, curricular year and class. Populate loads the user's class list once into _turmas and
' fills the level grid. Ticking levels rebuilds the year grid, and ticking years rebuilds the
' class grid. Every rebuild of the class grid ends by handing the ticked classes to the callback
' stored by Populate, so Populate must run before the click handlers can report anything. Year and
' class ticks survive rebuilds because each rebuild reads them before clearing the grid.
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs

Public Class ucSelectorTurmas
    Inherits InovarMais.Core.Web.UserControlBase

    ''' <summary>
    ''' Level key written into EFA-modality classes so that they all fall under one "EFA" row in the
    ''' level grid. A real level with this key would merge with that row.
    ''' </summary>
    Private _nivelEFA As Integer = 9999
    Private _turmas As New List(Of DTOTurmas)
    Private _anoLetivo As Integer
    ''' <summary>
    ''' Receives the ticked classes after each class-grid rebuild or class click. It is skipped
    ''' while Nothing.
    ''' </summary>
    Private _onTurmasSelected As Action(Of List(Of DTOTurmas))

    ''' <summary>
    ''' Popula o selector de acordo com os parametros passados
    ''' </summary>
    ''' <param name="incluirEFA">Incluir o Ensino Formação Avançado</param>
    ''' <param name="selectAll">Selecionar todos de origem</param>
    ''' <param name="pkNiveisUnchecked">Lista de identificadores que não devem ficar selecionados quando selectAll é true</param>
    Public Sub Populate(onTurmasSelected As Action(Of List(Of DTOTurmas)), incluirEFA As Boolean, incluirRecorrente As Boolean, Optional selectAll As Boolean = False, Optional pkNiveisUnchecked As List(Of Integer) = Nothing)
        _onTurmasSelected = onTurmasSelected

        Dim appHelper = ApplicationHelper.GetFromApplication()
        Dim sesHelper = SessionHelper.GetFromSession
        Dim dataInicio1P = sesHelper.AnoLectivo.Inicio1PGlobal
        Dim dataInicio3P = sesHelper.AnoLectivo.Inicio3PGlobal
        Dim turmaServices As New InovarServices.GLOBAL_.TurmaService

        ' Replaces any earlier list, so calling Populate again discards the previous classes and
        ' their ticks.
        _turmas = turmaServices.DaListaTurmasParaUtilizador(appHelper.Escola.ID, _
                                                   sesHelper.AnoLectivo.Inteiro, sesHelper.AnoLectivoProfissional.AnoLectivoInteiro, _
                                                   sesHelper.User.ID, 0, True, False, False, False, False, appHelper.Config_profissional.AnoCurricular123, _
                                                   incluirEFA, dataInicio1P, dataInicio3P, False, False, False, incluirRecorrente)

        ' trocar a modalidade de ensino EFA pelo nivel de ensino EFA
        For Each turma In _turmas
            ' The DTOs in _turmas are changed in place, so the level filter in FillAnos matches
            ' EFA classes against the EFA row's tag.
            If turma.ModalidadeEnsino_ = ModalidadeDeEnsino.EFA Then
                turma.FK_NivelEnsino = _nivelEFA
            End If
        Next

        ' The level grid must be filled first because FillAnos reads its ticks.
        GetAndFillNiveis(selectAll, pkNiveisUnchecked)

        'selectAll = true are typically used when the selector is populated for the first time, and all the types are used. If this is the case, then, go through all grids getting and filling all as well.
        If (selectAll) Then
            ' FillAnos already ends in FillTurmas(False), so FillTurmas(True) then ticks every
            ' class. With selectAll the callback therefore fires twice.
            FillAnos(True)
            FillTurmas(True)
        End If
        ' Only the year and class grids get a check-all control, and each one triggers the same
        ' refresh as a click in that grid.
        AddCheckAllToAllGrids(selectAll)
    End Sub

    ''' <summary>
    ''' Preenche o dataGrid com os Niveis de ensino
    ''' </summary>
    Private Sub GetAndFillNiveis(checked As Boolean, Optional pkNiveisUnchecked As List(Of Integer) = Nothing)
        dgNiveis.Clear()
        If _turmas IsNot Nothing AndAlso _turmas.Any Then
            ' When EFA classes exist, the distinct keys include _nivelEFA. The EFA row itself is
            ' added separately below.
            Dim hashNiveis = InovarServices.EnsinoBasico.UtilService.HashNivelEnsinoOrdered(_turmas.Select(Function(x) x.FK_NivelEnsino).Distinct.ToList)
            For Each niv In hashNiveis
                Dim isChecked = checked
                ' The exclusion list can only untick a level. It is not applied to the EFA row,
                ' which always takes checked.
                If pkNiveisUnchecked IsNot Nothing AndAlso pkNiveisUnchecked.Contains(niv.Key) Then
                    isChecked = False
                End If
                Dim rowIndex = dgNiveis.Rows.Add(New Object() {isChecked, niv.Value})
                dgNiveis.Rows(rowIndex).Tag = niv.Key
            Next
            If _turmas.Any(Function(x) x.ModalidadeEnsino_ = ModalidadeDeEnsino.EFA) Then
                Dim rowIndex = dgNiveis.Rows.Add(New Object() {checked, "EFA"})
                dgNiveis.Rows(rowIndex).Tag = _nivelEFA
            End If
        End If
    End Sub

    ''' <summary>
    ''' Preenche o dataGrid com os anos curriculares
    ''' </summary>
    Private Sub FillAnos(Optional checked As Boolean = False)
        Dim selNiveis = UiExtensions.GetSelectedTags(Of Integer)(dgNiveis.Rows, colSelectNiveis.Index, False)
        If selNiveis Is Nothing OrElse Not selNiveis.Any Then
            dgAnos.Clear()
            FillTurmas(False)
        Else
            Dim filtered = _turmas.Where(Function(x) selNiveis.Contains(x.FK_NivelEnsino))
            Dim grouped = filtered.GroupBy(Function(x) x.FK_Ano)
            ' Ticked years are read before the grid is cleared so they stay ticked if they still
            ' exist. For example, with year 7 ticked, ticking another level keeps year 7 ticked.
            Dim selAnos = UiExtensions.GetSelectedTags(Of Integer)(dgAnos.Rows, colSelectAnos.Index, False)
            dgAnos.Clear()
            For Each ano In grouped
                Dim isChecked = checked OrElse selAnos.Contains(ano.Key)
                ' The year label comes from the first class in the group.
                Dim rowIndex = dgAnos.Rows.Add(New Object() {isChecked, ano.First.NomeAnoEscolarFinal})
                dgAnos.Rows(rowIndex).Tag = ano.Key
            Next
            FillTurmas(False)
        End If
    End Sub

    ''' <summary>
    ''' Preenche o dataGrid com as turmas
    ''' </summary>
    Private Sub FillTurmas(Optional checked As Boolean = False)
        Dim selAnos = GetSelectedAnos()
        If selAnos Is Nothing OrElse Not selAnos.Any Then
            dgTurmas.Clear()
            SendAction()
        Else
            ' The current class ticks are captured before clearing, because the rows are rebuilt
            ' from _turmas.
            Dim selTurmas = GetSelectedTurmas()
            dgTurmas.Clear()
            Dim i = 1
            For Each turma In _turmas.Where(Function(x) selAnos.Contains(x.FK_Ano))
                ' A class counts as previously ticked when both AppItem_ and PK_Turma match. The
                ' row tag holds the DTO itself, and GetSelectedTurmas returns it.
                Dim isChecked = checked OrElse selTurmas.Any(Function(x) x.AppItem_ = turma.AppItem_ AndAlso x.PK_Turma = turma.PK_Turma)
                Dim rowIndex = dgTurmas.Rows.Add(New Object() {isChecked, turma.NomeTurmaComNomeAnoEscolar})
                dgTurmas.Rows(rowIndex).Tag = turma
                i += 1
            Next
            SendAction()
        End If
    End Sub

    ''' <summary>
    ''' Envia as turmas para o onTurmasSelected
    ''' </summary>
    Private Sub SendAction()
        ' An empty class grid still sends its selection, so the host learns when everything has
        ' been deselected.
        If _onTurmasSelected IsNot Nothing Then
            _onTurmasSelected(GetSelectedTurmas())
        End If
    End Sub

#Region "DataGridView - Eventos de click"

    Private Sub dgNiveis_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgNiveis.CellClick
        TryDoCellClick(dgNiveis, e, colSelectNiveis, Sub()
                                                         FillAnos()
                                                     End Sub)
    End Sub

    Private Sub dgAnos_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgAnos.CellClick
        TryDoCellClick(dgAnos, e, colSelectAnos, Sub()
                                                     FillTurmas()
                                                 End Sub)
    End Sub

    Private Sub dgTurmas_CellClick(sender As Object, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs) Handles dgTurmas.CellClick
        TryDoCellClick(dgTurmas, e, colSelectTurmas, Sub()
                                                         SendAction()
                                                     End Sub)
    End Sub

    Private Sub TryDoCellClick(dg As Gizmox.WebGUI.Forms.DataGridView, e As Gizmox.WebGUI.Forms.DataGridViewCellEventArgs, colSelect As Gizmox.WebGUI.Forms.DataGridViewColumn, act As Action)
        ' Only clicks in the grid's select column cause a refresh, and only when SkipCellClick
        ' returns False.
        If Not dg.SkipCellClick(e) AndAlso e.ColumnIndex = colSelect.Index AndAlso act IsNot Nothing Then
            act()
        End If
    End Sub

#End Region

    Private Sub AddCheckAllToAllGrids(checked As Boolean)
        DataGridViewCheckAll.AddToGrid(dgAnos, colSelectAnos, Sub(x) FillTurmas(), checked)
        DataGridViewCheckAll.AddToGrid(dgTurmas, colSelectTurmas, Sub(x) SendAction(), checked)
    End Sub

    Private Function GetSelectedNiveis() As List(Of Integer)
        Return UiExtensions.GetSelectedTags(Of Integer)(dgNiveis.Rows, colSelectNiveis.Index, True)
    End Function

    Private Function GetSelectedAnos() As List(Of Integer)
        Return UiExtensions.GetSelectedTags(Of Integer)(dgAnos.Rows, colSelectAnos.Index, True)
    End Function

    Private Function GetSelectedTurmas() As List(Of DTOTurmas)
        Return UiExtensions.GetSelectedTags(Of DTOTurmas)(dgTurmas.Rows, colSelectTurmas.Index, True)
    End Function

    ''' <summary>
    ''' Lets the host ask for the current selection again without rebuilding any grid.
    ''' </summary>
    Public Sub RaiseTurmasChanged()
        SendAction()
    End Sub

End Class
