' Lists the students with secondary-education qualifications for a chosen school year, lets the
' user narrow the list by class, process number and name, tick rows, and print diplomas for the
' ticked students in bulk. Populate builds the grid and filter header once, then fills the year
' combo, and LoadRegistos fetches, sorts and caches the records before refilling the filter combos
' and the grid. Filtering never fetches again: it rebuilds the grid from the cached list, and
' _canFilter stops filter events while combos are being refilled or reset. Printing collects the
' student ids kept in the Tag of each ticked row and passes them, with options read from the check
' boxes and radio buttons, to a hidden report control that is added when the form loads.
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarServices

Public Class JDiplomasSecundarioMassa
    Inherits FormBase

    ''' <summary>
    ''' School year whose records are loaded, taken from the session in Populate and afterwards from
    ''' the year combo.
    ''' </summary>
    Private _anoLetivo As Integer
    ''' <summary>
    ''' Cached result of the last load, already sorted; Filter only narrows this list.
    ''' </summary>
    Private _registos As New List(Of EnsinoSecundario.HabilitacoesService.AlunoTurmaHabilitacoesSecundario)
    ''' <summary>
    ''' Makes BuildGrid create the columns and filter controls only once, even if Populate runs
    ''' again.
    ''' </summary>
    Private _designAlreadyBuilt As Boolean = False
    ''' <summary>
    ''' False while the filter combos are being refilled or reset, so their SelectedValueChanged
    ''' events do not call Filter halfway through.
    ''' </summary>
    Private _canFilter As Boolean
    ''' <summary>
    ''' Assigned through ByRef by GetComboboxFiltros inside BuildGrid, so they are Nothing until
    ''' BuildGrid has run.
    ''' </summary>
    Dim cmbTurma, cmbProcesso, cmbNome As ComboBox

    Private _reportControl As S02

    ''' <summary>
    ''' Text of the first entry in each filter combo, meaning no filter; IsFilterEmpty compares
    ''' against it.
    ''' </summary>
    Private Const _filterEmptyValue As String = " -- "

    ''' <summary>
    ''' Column order matters: the check box is cell 0, read by GetSelected and set by select-all,
    ''' followed by Turma, Processo and Nome in the order FillGrid passes values to Rows.Add.
    ''' </summary>
    Private Sub BuildGrid()

        If Not _designAlreadyBuilt Then

            Dim listSGC As New List(Of SemestresDGHelper.GroupColunas)
            Dim dgh As New SemestresDGHelper

            Dim colSelect As New SemestresDGHelper.Coluna("colCheckAll", " ", 40, Nothing) With {
                .Tipo = SemestresDGHelper.ColumnType.CheckBox,
                .IsReadonly = False,
                .Alignment = DataGridViewContentAlignment.MiddleCenter
            }
            listSGC.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(colSelect))


            ' GetComboboxFiltros creates the combo and stores it in the field, so the field and
            ' the header control are the same instance.
            listSGC.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetComboboxFiltros(cmbTurma), "colTurma", "Turma", 60))
            listSGC.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetComboboxFiltros(cmbProcesso), "colProcesso", "Processo", 70))
            listSGC.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetComboboxFiltros(cmbNome), "colNome", "Nome", 70, Nothing, True))

            listSGC.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetBtnClearFiltros, "colClearFiltros", " ", 28))

            dg.Columns.Clear()
            pnlFiltros.Controls.Clear()

            dgh.AddGroupedColumns(dg, pnlFiltros, listSGC)
            _designAlreadyBuilt = True
        End If
    End Sub

    Sub Populate()
        BuildGrid()

        Me._anoLetivo = SessionHelper.GetFromSession.AnoLectivo.Inteiro
        Dim anos = GLOBAL_.AnoLetivoService.GetAnosLectivosAlunosEProfissional().ToList
        ' The handler is detached while the data source and initial year are set, so that setting
        ' them does not trigger a second LoadRegistos; it is attached again after the load.
        RemoveHandler Me.cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
        Me.cmbAnoLetivo.SetDataSource(anos, "Key", "Value")
        Me.cmbAnoLetivo.SelectedValue = Me._anoLetivo

        Me.LoadRegistos()

        AddHandler Me.cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
    End Sub

    Private Sub cmbAnoLetivo_SelectedValueChanged(sender As Object, e As EventArgs)
        If Me.cmbAnoLetivo.SkipSelectedValueChanged(Of Integer)() Then Exit Sub
        ' A value of zero is ignored and keeps the previous year and grid.
        If CInteger(Me.cmbAnoLetivo.SelectedValue) = 0 Then Exit Sub
        _anoLetivo = CInteger(Me.cmbAnoLetivo.SelectedValue)
        LoadRegistos()
    End Sub

    Private Sub LoadRegistos()
        ' Sorting by Processo then Nome fixes the row order, and Where in Filter keeps that order.
        Me._registos = EnsinoSecundario.HabilitacoesService.GetAlunosComHabilitacao(_anoLetivo) _
        .OrderBy(Function(x) x.Processo) _
        .ThenBy(Function(x) x.Nome) _
        .ToList()

        ' FillFilters resets the combos with _canFilter off, so the grid is filled with the full,
        ' unfiltered list.
        FillFilters(_registos)
        FillGrid(_registos)

    End Sub

    Private Sub FillGrid(registos As List(Of EnsinoSecundario.HabilitacoesService.AlunoTurmaHabilitacoesSecundario))
        dg.Rows.Clear()
        ' Counts the list passed in, so after filtering the label shows only the matching rows.
        Dim total As Integer = registos.Count

        For Each i In registos
            Dim rIndex = dg.Rows.Add(False, i.NomeTurma, i.Processo, i.Nome)
            ' The Tag holds the student id that GetSelected reads back.
            dg.Rows(rIndex).Tag = i.IdAluno
        Next

        ' Contagem de registos 
        lblTotalRegistos.Text = $"Contagem de registos: {total}"

    End Sub

    Private Sub TryPrintSelected()

        Dim ids = GetSelected()
        Dim totalSelected = ids.Count

        ' No selection warns, more than one asks for confirmation and prints in the callback, and
        ' exactly one prints straight away.
        If totalSelected = 0 Then
            MyMsg.W("Não selecionou nenhum aluno.")
        ElseIf totalSelected > 1 Then
            MyMsg.YN("Imprimir diplomas para os {0} alunos selecionados?".FormatWith(totalSelected), Sub() Print(ids))
        Else
            Print(ids)
        End If

    End Sub

    Private Sub Print(idsAlunos As List(Of Integer))

        Dim _opts As New PrePrintDTO
        ' The single ckbImp check box turns off both the document validity date and the card
        ' digits.
        _opts.ComDataValidadeDocIdent = Not Me.ckbImp.Checked
        _opts.ComDigitosCC = Not Me.ckbImp.Checked
        _opts.ModeloWordAPartir2022 = Me.ckbModeloAPartir2022.Checked

        ' If neither radio button is checked, Extensao and Formato keep whatever PrePrintDTO
        ' starts with.
        If Me.rbtDoc.Checked Then
            _opts.Extensao = ".doc"
            _opts.Formato = DownloadContentType.DOC
        ElseIf Me.rbtPDF.Checked Then
            _opts.Extensao = ".pdf"
            _opts.Formato = DownloadContentType.PDF
        End If

        Me._reportControl.PrintAsync(idsAlunos, _opts)
    End Sub

    Private Function GetSelected() As List(Of Integer)
        Dim ids As New List(Of Integer)
        For Each i As DataGridViewRow In dg.Rows
            If CBool(i.Cells(0).Value) Then
                ids.Add(CInt(i.Tag))
            End If
        Next
        Return ids
    End Function

    Private Sub FilterEvent(sender As Object, e As EventArgs)
        Filter()
    End Sub

    Private Sub Filter()
        If Not Me._canFilter Then Exit Sub

        ' Starts from a predicate that accepts every row and And-chains one condition per
        ' non-empty combo; for example, class "10A" with process "1234" keeps only rows matching
        ' both.
        Dim func As Func(Of EnsinoSecundario.HabilitacoesService.AlunoTurmaHabilitacoesSecundario, Boolean) = Function(x) True

        If Not IsFilterEmpty(cmbTurma.Text) Then
            func = func.And(Function(x) x.NomeTurma = cmbTurma.Text)
        End If

        If Not IsFilterEmpty(cmbProcesso.Text) Then
            ' The process text is converted once, before the lambda captures it.
            Dim processo = CInteger(cmbProcesso.Text)
            func = func.And(Function(x) x.Processo = processo)
        End If

        If Not IsFilterEmpty(cmbNome.Text) Then
            func = func.And(Function(x) x.Nome = cmbNome.Text)
        End If

        FillGrid(Me._registos.Where(func).ToList)
    End Sub

    Private Sub ClearFiltersEvent(sender As Object, e As EventArgs)
        ' Filtering is suspended while each combo goes back to index 0, the " -- " entry, and then
        ' runs once at the end.
        Me._canFilter = False
        For Each i As Control In pnlFiltros.Controls
            Dim cmb = TryCast(i, ComboBox)
            If cmb IsNot Nothing Then cmb.SelectedIndex = 0
        Next
        Me._canFilter = True

        Filter() 'Apos limpar os filtros executa a filtragem
    End Sub

    Private Sub FillFilters(registos As IEnumerable(Of EnsinoSecundario.HabilitacoesService.AlunoTurmaHabilitacoesSecundario))
        ' Keys remove duplicates, so two students in the same class give a single Turma entry.
        Dim dicProcesso As New Dictionary(Of Integer, String)
        Dim dicTurma As New Dictionary(Of String, String)
        Dim dicNome As New Dictionary(Of String, String)

        For Each i In registos
            dicTurma(i.NomeTurma) = i.NomeTurma
            dicProcesso(i.Processo) = CStr(i.Processo)
            dicNome(i.Nome) = i.Nome
        Next

        Me._canFilter = False

        FillComboWithDefault(Me.cmbTurma, dicTurma)
        FillComboWithDefaultInteger(Me.cmbProcesso, dicProcesso)
        FillComboWithDefault(Me.cmbNome, dicNome)

        Me._canFilter = True
    End Sub

    Private Sub FillComboWithDefaultInteger(cmb As ComboBox, dic As Dictionary(Of Integer, String))
        ' Integer keys sort numerically; the " -- " entry is inserted at index 0 after sorting, so
        ' it is always first, and its key -2 is never compared because filtering reads the combo
        ' Text.
        Dim lstOrdered = dic.OrderBy(Function(x) x.Key).ToList
        'https://www.tabnine.com/academy/vb-net/how-to-insert-into-list/
        lstOrdered.Insert(0, New KeyValuePair(Of Integer, String)(-2, _filterEmptyValue))
        cmb.SetDataSource(lstOrdered, "Key", "Value")
    End Sub

    Private Sub FillComboWithDefault(cmb As ComboBox, dic As Dictionary(Of String, String))
        ' String keys are sorted with the default string comparer before the " -- " entry is put
        ' in front.
        Dim lstOrdered = dic.OrderBy(Function(x) x.Key).ToList
        'https://www.tabnine.com/academy/vb-net/how-to-insert-into-list/
        lstOrdered.Insert(0, New KeyValuePair(Of String, String)(_filterEmptyValue, _filterEmptyValue))
        cmb.SetDataSource(lstOrdered, "Key", "Value")
    End Sub

    Private Function CreateDictionary(Of TKey, TValue)(firstKey As TKey, firstValue As TValue) As Dictionary(Of TKey, TValue)
        Dim dict As New Dictionary(Of TKey, TValue)
        dict.Add(firstKey, firstValue)
        Return dict
    End Function

    Private Function IsFilterEmpty(filter As String) As Boolean
        ' Null or blank text counts as no filter, as does the " -- " entry.
        Return String.IsNullOrWhiteSpace(filter) OrElse filter = _filterEmptyValue
    End Function

    ''' <summary>
    ''' Wraps the clear button in a panel with 2-pixel side padding; clicking it runs
    ''' ClearFiltersEvent.
    ''' </summary>
    Private Function GetBtnClearFiltros() As Panel
        Dim btnClearFiltros As New Button

        btnClearFiltros.CustomTemplate = "BtLimpar"
        btnClearFiltros.ForceApplyCustomTemplate()
        btnClearFiltros.Dock = DockStyle.Fill
        AddHandler btnClearFiltros.Click, AddressOf Me.ClearFiltersEvent

        Dim pnl As New Panel
        pnl.DockPadding.Left = 2
        pnl.DockPadding.Right = 2
        pnl.DockPadding.Top = 0
        pnl.DockPadding.Bottom = 0

        pnl.Controls.Add(btnClearFiltros)

        Return pnl
    End Function

    Private Function GetComboboxFiltros(ByRef cmb As ComboBox) As ComboBox
        cmb = New ComboBox
        cmb.CustomTemplate = "TemporarioComboBox"
        cmb.ForceApplyCustomTemplate()
        ' DropDownList limits Text to the listed entries, so the process filter text is either "
        ' -- " or a number taken from the records.
        cmb.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler cmb.SelectedValueChanged, AddressOf FilterEvent
        Return cmb
    End Function

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Me.TryPrintSelected()
    End Sub

    Private Sub JDiplomasSecundarioMassa_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The report control is created hidden and added to the form at load, and Print relies on
        ' it existing.
        Me._reportControl = New S02()
        Me._reportControl.Visible = False
        Me.Controls.Add(Me._reportControl)
    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Dim chk = DirectCast(sender, CheckBox)
        ' The grid is hidden while every row's check box is set, then shown again.
        dg.Visible = False
        Dim _checked As Boolean = chk.Checked
        For Each row As DataGridViewRow In dg.Rows
            row.Cells(0).Value = _checked
        Next
        dg.Visible = True
    End Sub


    Private Sub ckbModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles ckbModeloAPartir2022.CheckedChanged
        ' Choosing the model from 2022 forces DOC output; unchecking it leaves the format choice
        ' as it is.
        If ckbModeloAPartir2022.Checked Then
            rbtDoc.Checked = True
            rbtPDF.Checked = False
        End If

    End Sub
End Class
