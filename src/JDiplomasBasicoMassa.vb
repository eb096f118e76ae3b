' Lists the students who have a qualification in a chosen school year, lets the user narrow the
' grid with three dropdown filters in the grid header, and prints diplomas for the ticked rows as
' Word or PDF. Populate builds the layout once, fills the year combo and loads the records, and
' changing the year reloads them. _registos keeps the full sorted list and every filter pass
' redraws the grid from it, which clears all ticks. _canFilter stops Filter from running while the
' filter combos are being refilled or reset. The ticked student ids go to the hidden report
' control that is created on Load.
Imports InovarMais
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.EnsinoBasico.HabilitacaoService
Imports InovarDestaques
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports EnsinoBasico.Utils
Imports Gizmox.WebGUI.Forms

Public Class JDiplomasBasicoMassa

    Private _anoLetivo As Integer
    ''' <summary>
    ''' Full record list for the current year, ordered by Processo then Nome. Filter only reads it,
    ''' so the filtered rows keep this order.
    ''' </summary>
    Private _registos As New List(Of AlunoTurmaHabilitacoesBasico)
    ''' <summary>
    ''' BuildGrid creates the filter combos and wires them to FilterEvent, so it must run only once
    ''' per form.
    ''' </summary>
    Private _designAlreadyBuilt As Boolean = False
    ''' <summary>
    ''' Kept False while the combos are being filled or reset, so any SelectedValueChanged raised in
    ''' the meantime returns early from Filter.
    ''' </summary>
    Private _canFilter As Boolean
    Private cmbTurma As ComboBox
    Private cmbProcesso As ComboBox
    Private cmbNome As ComboBox
    Private _reportControl As EB221

    ''' <summary>
    ''' Sentinel shown as the first item of each filter combo, meaning "no filter". IsFilterEmpty
    ''' compares combo text against it.
    ''' </summary>
    Private Const _filterEmptyValue As String = " -- "

#Region "Build"

    ''' <summary>
    ''' The column order here (checkbox, Turma, Processo, Nome, clear button) must match the values
    ''' that FillGrid passes to Rows.Add. GetComboboxFiltros takes the fields ByRef, so cmbTurma,
    ''' cmbProcesso and cmbNome are the same instances shown in the header.
    ''' </summary>
    Private Sub BuildGrid()

        'check design was already built
        If _designAlreadyBuilt Then Exit Sub

        'initialize group header
        Dim groupHeader As New List(Of SemestresDGHelper.GroupColunas)

        'add coluna titulo
        Dim colTitulo As New SemestresDGHelper.Coluna("colCheckAll", " ", 40, Nothing)
        colTitulo.Tipo = SemestresDGHelper.ColumnType.CheckBox
        colTitulo.IsReadonly = False
        colTitulo.Alignment = DataGridViewContentAlignment.MiddleCenter
        groupHeader.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(colTitulo))

        'turma column
        groupHeader.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetComboboxFiltros(cmbTurma), "colTurma", "Turma", 60, Nothing))

        'processo column
        groupHeader.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetComboboxFiltros(cmbProcesso), "colProcesso", "Processo", 70, Nothing))

        'nome column
        groupHeader.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetComboboxFiltros(cmbNome), "colNome", "Nome", 70, Nothing, True, DataGridViewContentAlignment.MiddleLeft))

        'clearFiltros
        groupHeader.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetBtnClearFiltros(), "colClearFiltros", " ", 28, Nothing))

        'clear all other controls from the grid
        dg.Columns.Clear()

        'clear partial controls from pnlFiltros
        pnlFiltros.Controls.Clear()

        'add the grouped columns to the grid
        Dim dgSem As New SemestresDGHelper
        ' pnlFiltros is the container for the header controls, and ClearFiltersEvent later finds
        ' the combos by scanning it.
        dgSem.AddGroupedColumns(dg, Me.pnlFiltros, groupHeader, False, 23)

        _designAlreadyBuilt = True

    End Sub

#End Region

    Public Sub Populate()

        'initialize design
        BuildGrid()

        ' The year starts from the session's current school year.
        _anoLetivo = SessionHelper.GetFromSession.AnoLectivo.Inteiro

        Dim anosLetivos = GLOBAL_.AnoLetivoService.GetAnosLectivosAlunosEProfissional.ToList

        'remove SelectedValueChanged event to avoid entering in "cmbAnoLetivo_SelectedValueChanged"
        RemoveHandler cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
        Me.cmbAnoLetivo.SetDataSource(anosLetivos, "Key", "Value")
        Me.cmbAnoLetivo.SelectedValue = _anoLetivo

        LoadRegistos()

        ' The handler is removed before being added again, so repeated calls to Populate do not
        ' stack handlers.
        AddHandler cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged

    End Sub

    Private Sub cmbAnoLetivo_SelectedValueChanged(sender As Object, e As EventArgs)

        If cmbAnoLetivo.SkipSelectedValueChanged(Of Integer)(False) Then Exit Sub

        ' A zero selection is ignored, so the previous year and its grid stay in place.
        If CInteger(cmbAnoLetivo.SelectedValue) = 0 Then Exit Sub

        _anoLetivo = CInteger(cmbAnoLetivo.SelectedValue)

        Me.LoadRegistos()

    End Sub

    Private Sub LoadRegistos()

        _registos = HabilitacaoService.GetAlunosComHabilitacao(_anoLetivo).OrderBy(Function(x) x.Processo).ThenBy(Function(x) x.Nome).ToList

        ' Filter options are rebuilt from the new year's records before the grid is filled, so
        ' values from the previous year are not offered.
        FillFilters(_registos)

        FillGrid(_registos)

    End Sub

    Private Sub FillGrid(registos As List(Of AlunoTurmaHabilitacoesBasico))

        Dim tt As Integer
        dg.Rows.Clear()
        tt = registos.Count

        For Each item In registos
            ' The checkbox cell starts unticked. The row Tag stores IdAluno, which GetSelected
            ' reads back.
            Dim rowId As Integer = dg.Rows.Add(False, item.NomeTurma, item.Processo, item.Nome)
            dg.Rows(rowId).Tag = item.IdAluno
        Next

        ' Counts only the rows passed in, so after filtering it shows the filtered count, not the
        ' year total.
        lblTotalRegistos.Text = String.Format("Contagem de registos: {0}", tt)

    End Sub

#Region "Print"

    Private Sub TryPrintSelected()

        Dim idsAlunos = GetSelected()

        Dim total As Integer = idsAlunos.Count

        If (total = 0) Then
            MyMsg.W("Não selecionou nenhum aluno.")
            Exit Sub
        End If

        ' Only a multi-row selection asks for confirmation. For example, with 3 rows ticked the
        ' prompt reads "...os 3 alunos..." and Print is passed as the callback. A single row
        ' prints immediately.
        If (total > 1) Then
            MyMsg.YN("Imprimir diplomas para os {0} alunos selecionados?".FormatWith(total), Sub() Print(idsAlunos))
        Else
            Print(idsAlunos)
        End If

    End Sub

    Private Sub Print(idsAlunos As List(Of Integer))

        Dim printPreference As New PrePrintDTO
        ' If neither radio button is checked, printPreference keeps the PrePrintDTO defaults.
        If (rbtDoc.Checked) Then
            printPreference.Extensao = ".doc"
            printPreference.Formato = DownloadContentType.MicrosoftWord
        ElseIf (rbtPDF.Checked) Then
            printPreference.Extensao = ".pdf"
            printPreference.Formato = DownloadContentType.Pdf
        End If

        _reportControl.PrintAsync(idsAlunos, printPreference)

    End Sub

    ''' <summary>
    ''' Scans only the rows currently in the grid, so rows hidden by a filter are never printed,
    ''' even if they were ticked earlier.
    ''' </summary>
    Private Function GetSelected() As List(Of Integer)

        Dim idsAlunos As New List(Of Integer)
        For Each r As DataGridViewRow In dg.Rows

            'check if selected
            If CBool(r.Cells(0).Value) Then idsAlunos.Add(CInt(r.Tag))

        Next

        Return idsAlunos

    End Function

#End Region

#Region "Filters"

    Private Sub FilterEvent(sender As Object, e As EventArgs)
        Me.Filter()
    End Sub

    Private Sub Filter()

        If Not _canFilter Then Exit Sub

        ' Starts from an always-true predicate and ANDs one condition per active filter. For
        ' example, Turma "5A" plus Processo "123" keeps only rows that match both.
        Dim pred As Func(Of AlunoTurmaHabilitacoesBasico, Boolean) = Function(x) True

        If Not IsFilterEmpty(cmbTurma.Text) Then pred = pred.And(Function(x) x.NomeTurma = cmbTurma.Text)
        If Not IsFilterEmpty(cmbProcesso.Text) Then
            ' The process number is parsed once, outside the lambda. The Turma and Nome lambdas
            ' read the combo text while ToList enumerates, which happens immediately.
            Dim numProcesso As Integer = CInteger(cmbProcesso.Text)
            pred = pred.And(Function(x) x.Processo = numProcesso)
        End If
        If Not IsFilterEmpty(cmbNome.Text) Then pred = pred.And(Function(x) x.Nome = cmbNome.Text)


        FillGrid(_registos.Where(pred).ToList)

    End Sub

    Private Sub ClearFiltersEvent(sender As Object, e As EventArgs)

        ' Each combo is reset to index 0, the sentinel entry, with filtering suppressed. Filter
        ' then runs once at the end instead of once per combo.
        _canFilter = False
        For Each ctrl As Control In pnlFiltros.Controls
            Dim cmb As ComboBox = TryCast(ctrl, ComboBox)
            If cmb IsNot Nothing Then
                cmb.SelectedIndex = 0
            End If
        Next
        _canFilter = True

        Me.Filter()

    End Sub

    Private Sub FillFilters(registos As IEnumerable(Of AlunoTurmaHabilitacoesBasico))

        ' Dictionary keys remove duplicates. Two students in the same turma write the same key, so
        ' the turma appears once in the combo.
        Dim dicProcesso As New Dictionary(Of Integer, String)
        Dim dicTurma As New Dictionary(Of String, String)
        Dim dicNome As New Dictionary(Of String, String)

        For Each item In registos

            dicTurma(item.NomeTurma) = item.NomeTurma
            dicProcesso(item.Processo) = CStr(item.Processo)
            dicNome(item.Nome) = item.Nome

        Next

        _canFilter = False
        FillComboWithDefault(cmbTurma, dicTurma)
        FillComboWithDefaultInteger(cmbProcesso, dicProcesso)
        FillComboWithDefault(cmbNome, dicNome)
        _canFilter = True

    End Sub

    Private Sub FillComboWithDefaultInteger(cmb As ComboBox, dic As Dictionary(Of Integer, String))

        Dim datasource As List(Of KeyValuePair(Of Integer, String)) = dic.OrderBy(Function(x) x.Key).ToList
        ' The sentinel is given key -2 in the integer combo. Filtering relies on the displayed
        ' text " -- ", not on this key.
        datasource.Insert(0, New KeyValuePair(Of Integer, String)(-2, _filterEmptyValue))
        cmb.SetDataSource(datasource, "Key", "Value")

    End Sub

    Private Sub FillComboWithDefault(cmb As ComboBox, dic As Dictionary(Of String, String))

        Dim datasource As List(Of KeyValuePair(Of String, String)) = dic.OrderBy(Function(x) x.Key).ToList
        datasource.Insert(0, New KeyValuePair(Of String, String)(_filterEmptyValue, _filterEmptyValue))
        cmb.SetDataSource(datasource, "Key", "Value")

    End Sub

    ''' <summary>
    ''' Builds a dictionary that already holds one entry, the given key and value.
    ''' </summary>
    Private Function CreateDictionary(Of TKey, TValue)(firstKey As TKey, firstValue As TValue) As Dictionary(Of TKey, TValue)
        Dim dic As New Dictionary(Of TKey, TValue)
        dic.Add(firstKey, firstValue)
        Return dic
    End Function

    ''' <summary>
    ''' Empty or whitespace text counts as no filter, the same as the sentinel.
    ''' </summary>
    Private Function IsFilterEmpty(ByVal filter As String) As Boolean
        Return String.IsNullOrWhiteSpace(filter) OrElse filter = _filterEmptyValue
    End Function

#End Region

#Region "Get Controls"

    ''' <summary>
    ''' The clear button fills a panel with 2-pixel left and right padding, and clicking it runs
    ''' ClearFiltersEvent.
    ''' </summary>
    Private Function GetBtnClearFiltros() As Panel
        Dim btnClearFiltros As Button = New Button
        btnClearFiltros.CustomTemplate = "BtLimpar"
        btnClearFiltros.ForceApplyCustomTemplate(True)
        btnClearFiltros.Dock = DockStyle.Fill
        AddHandler btnClearFiltros.Click, AddressOf ClearFiltersEvent
        Dim p As Panel = New Panel
        p.DockPadding.Left = 2
        p.DockPadding.Right = 2
        p.DockPadding.Top = 0
        p.DockPadding.Bottom = 0
        p.Controls.Add(btnClearFiltros)
        Return p
    End Function

    ''' <summary>
    ''' Replaces the caller's field with a new combo. DropDownList restricts the text to listed
    ''' values, so the equality tests in Filter match record values exactly.
    ''' </summary>
    Private Function GetComboboxFiltros(ByRef cmb As ComboBox) As ComboBox

        cmb = New ComboBox
        cmb.CustomTemplate = "TemporarioComboBox"
        cmb.ForceApplyCustomTemplate(True)
        cmb.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler cmb.SelectedValueChanged, AddressOf FilterEvent

        Return cmb

    End Function

#End Region

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click

        TryPrintSelected()

    End Sub

    ''' <summary>
    ''' The report control is created hidden and added to the form so that Print can call PrintAsync
    ''' on it.
    ''' </summary>
    Private Sub JDiplomasSecundarioMassa_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        _reportControl = New EB221
        _reportControl.Visible = False
        Me.Controls.Add(_reportControl)

    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged

        Dim chkAll As CheckBox = CType(sender, CheckBox)
        ' The grid is hidden while every row's checkbox is set to the header checkbox's state,
        ' then shown again once all rows are updated.
        dg.Visible = False
        Dim isChecked As Boolean = chkAll.Checked
        For Each r As DataGridViewRow In dg.Rows
            r.Cells(0).Value = isChecked
        Next
        dg.Visible = True

    End Sub

End Class
