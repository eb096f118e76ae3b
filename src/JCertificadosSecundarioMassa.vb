' Lists the secondary students with a habilitação for one school year, lets the user narrow the
' grid with three drop-down filters, and prints certificates for the checked rows. Populate must
' run first. It builds the grid and filter header once, picks the session's year, loads the
' records and only then hooks year changes. Each load sorts the records, rebuilds the filter lists
' from them and refills the grid. Filtering always works over the full loaded list kept in
' _registos. The _canFilter flag keeps filtering off while the filter combos are being refilled or
' reset.
Imports InovarServices.EnsinoSecundario.HabilitacoesService
Imports InovarServices.EnsinoSecundario
Imports InovarMais.Core.Extensions
Imports InovarServices.GLOBAL_
Imports Gizmox.WebGUI.Forms

Public Class JCertificadosSecundarioMassa

    ''' <summary>
    ''' Year whose records are shown; it starts from the session and follows cmbAnoLetivo.
    ''' </summary>
    Private _anoLetivo As Integer
    ''' <summary>
    ''' Full unfiltered result of the last load; the grid shows this list or a filtered subset of
    ''' it.
    ''' </summary>
    Private _registos As New List(Of AlunoTurmaHabilitacoesSecundario)
    ''' <summary>
    ''' Makes BuildGrid a no-op after the first call, so calling Populate again does not recreate
    ''' the columns or filter controls.
    ''' </summary>
    Private _designAlreadyBuilt As Boolean = False
    ''' <summary>
    ''' False while filter combos are refilled or reset, so the SelectedValueChanged events raised
    ''' by SetDataSource or SelectedIndex do not refilter with half-set filters.
    ''' </summary>
    Private _canFilter As Boolean
    ''' <summary>
    ''' Created by GetComboboxFiltros during BuildGrid; Nothing until then.
    ''' </summary>
    Private cmbTurma As ComboBox
    Private cmbProcesso As ComboBox
    Private cmbNome As ComboBox
    Private _reportControl As S17

    ''' <summary>
    ''' Placeholder shown first in every filter combo; selecting it means the column is not
    ''' filtered.
    ''' </summary>
    Const _filterEmptyValue = " -- "


    Private Sub BuildGrid()
        ' The checkbox column must stay first, because GetSelected and chkSelectAll read cell 0.
        ' The next three columns must match the order of the values FillGrid adds to each row.
        If _designAlreadyBuilt Then Return
        Dim grupoColunas As New List(Of SemestresDGHelper.GroupColunas)
        Dim colCheck As New SemestresDGHelper.Coluna("colCheckAll", " ", 40, Nothing) With {.Tipo = SemestresDGHelper.ColumnType.CheckBox, .IsReadonly = False, .Alignment = DataGridViewContentAlignment.MiddleCenter}
        grupoColunas.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(colCheck))
        grupoColunas.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetComboboxFiltros(Me.cmbTurma), "colTurma", "Turma", 60, Nothing))
        grupoColunas.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetComboboxFiltros(Me.cmbProcesso), "colProcesso", "Processo", 70, Nothing))
        grupoColunas.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetComboboxFiltros(Me.cmbNome), "colNome", "Nome", 70, Nothing, True, DataGridViewContentAlignment.MiddleLeft))
        grupoColunas.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(Me.GetBtnClearFiltros(), "colClearFiltros", " ", 28, Nothing))

        dg.Columns.Clear()
        pnlFiltros.Controls.Clear()

        Dim sh As New SemestresDGHelper
        sh.AddGroupedColumns(dg, pnlFiltros, grupoColunas, False, 23)
        _designAlreadyBuilt = True
    End Sub

    Public Sub Populate()
        BuildGrid()
        _anoLetivo = SessionHelper.GetFromSession().AnoLectivo.Inteiro
        Dim anosLectivos = AnoLetivoService.GetAnosLectivosAlunosEProfissional.ToList()
        ' The handler is detached while the data source and selected value are set, so setup does
        ' not trigger a second load. It is reattached after the first load.
        RemoveHandler cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
        cmbAnoLetivo.SetDataSource(anosLectivos, "Key", "Value")
        cmbAnoLetivo.SelectedValue = _anoLetivo

        LoadRegistos()
        AddHandler cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
    End Sub

    Private Sub cmbAnoLetivo_SelectedValueChanged(sender As Object, e As EventArgs)
        If cmbAnoLetivo.SkipSelectedValueChanged(Of Integer)(False) Then Return
        ' Comparing an Integer with Nothing tests for zero, so a selection that converts to 0
        ' leaves the year and grid unchanged.
        If CInteger(Me.cmbAnoLetivo.SelectedValue) = Nothing Then Return

        _anoLetivo = CInteger(Me.cmbAnoLetivo.SelectedValue)
        LoadRegistos()
    End Sub

    Private Sub LoadRegistos()
        ' Filter options are built from this full list, so they list every value of the year, not
        ' just the rows that pass the current filters.
        Me._registos = HabilitacoesService.GetAlunosComHabilitacao(_anoLetivo).OrderBy(Function(x) x.Processo).ThenBy(Function(x) x.Nome).ToList
        FillFilters(Me._registos)
        FillGrid(Me._registos)
    End Sub

    ''' <summary>
    ''' Every row is recreated unchecked, so refiltering drops earlier checks. The Tag keeps IdAluno
    ''' for GetSelected. The label counts only the rows shown.
    ''' </summary>
    Private Sub FillGrid(registos As List(Of AlunoTurmaHabilitacoesSecundario))
        dg.Rows.Clear()
        Dim qtd = registos.Count
        For Each aluno In registos
            Dim index = dg.Rows.Add(New Object() {False, aluno.NomeTurma, aluno.Processo, aluno.Nome})
            dg.Rows(index).Tag = aluno.IdAluno
        Next

        lblTotalRegistos.Text = String.Format("Contagem de registos: {0}", qtd)
    End Sub

    ''' <summary>
    ''' With no rows checked it warns. With more than one it prints only after the user confirms
    ''' through the callback. With exactly one it prints straight away.
    ''' </summary>
    Private Sub TryPrintSelected()
        Dim idsAlunos As List(Of Integer) = GetSelected()
        Dim qtd = idsAlunos.Count
        If qtd = 0 Then
            MyMsg.W("Não selecionou nenhum aluno.")
            Return
        ElseIf qtd > 1 Then
            MyMsg.YN("Imprimir certificados para os {0} alunos selecionados?".FormatWith(qtd), Sub() Print(idsAlunos))
        Else
            Print(idsAlunos)
        End If
    End Sub


    Private Sub Print(idsAlunos As List(Of Integer))

        Dim dto = New PrePrintDTO() With
            {
            .IncluirRegistoParticipacao = rbtnSim.Checked,
            .ModeloWordAPartir2022 = ckbModeloAPartir2022.Checked
            }
        'Gerar relatório
        If rbtDoc.Checked Then
            dto.Extensao = ".docx"
            dto.Formato = InovarMais.Core.Shared.DownloadContentType.Docx
        ElseIf rbtPDF.Checked Then
            dto.Extensao = ".pdf"
            dto.Formato = InovarMais.Core.Shared.DownloadContentType.Pdf
        End If
        _reportControl.PrintAsync(idsAlunos, dto)
    End Sub

    Private Function GetSelected() As List(Of Integer)
        Dim lst As New List(Of Integer)
        ' Only rows currently in the grid are read, so students hidden by a filter are never
        ' included.
        For Each row As DataGridViewRow In dg.Rows
            If CBool(row.Cells(0).Value) Then lst.Add(CInt(row.Tag))
        Next
        Return lst
    End Function


    Private Sub FilterEvent(sender As Object, e As EventArgs)
        Filter()
    End Sub

    Private Sub Filter()
        If Not _canFilter Then Return

        ' Starts from an always-true predicate and ANDs each non-empty filter. For example, Turma
        ' "10A" with Processo "1234" keeps only rows matching both.
        Dim filterTurma As Func(Of AlunoTurmaHabilitacoesSecundario, Boolean) = Function(x) True
        If Not IsFilterEmpty(cmbTurma.Text) Then filterTurma = filterTurma.And(Function(x) x.NomeTurma = cmbTurma.Text)

        If Not IsFilterEmpty(cmbProcesso.Text) Then
            ' The Processo text is converted once, outside the lambda, so the comparison is
            ' between integers.
            Dim f As Integer = CInteger(cmbProcesso.Text)
            filterTurma = filterTurma.And(Function(x) x.Processo = f)
        End If

        If Not IsFilterEmpty(cmbNome.Text) Then filterTurma = filterTurma.And(Function(x) x.Nome = cmbNome.Text)

        FillGrid(_registos.Where(filterTurma).ToList)
    End Sub

    Private Sub ClearFiltersEvent(sender As Object, e As EventArgs)
        ' Resetting the combos with filtering off avoids one refilter per combo. The single Filter
        ' call afterwards shows the full list again.
        _canFilter = False
        For Each c As Control In pnlFiltros.Controls
            Dim cmb As ComboBox = TryCast(c, ComboBox)
            ' The clear button sits inside a Panel, so TryCast skips it and only combos are reset.
            If cmb IsNot Nothing Then
                cmb.SelectedIndex = 0
            End If
        Next
        _canFilter = True
        Filter()
    End Sub

    Private Sub FillFilters(registos As IEnumerable(Of AlunoTurmaHabilitacoesSecundario))
        Dim ht As New Dictionary(Of Integer, String)
        Dim t As New Dictionary(Of String, String)
        Dim n As New Dictionary(Of String, String)
        For Each r As AlunoTurmaHabilitacoesSecundario In registos
            ' Keying each dictionary by its own value removes duplicates. For example, thirty
            ' students in one turma give one Turma entry.
            t(r.NomeTurma) = r.NomeTurma
            ht(r.Processo) = CStr(r.Processo)
            n(r.Nome) = r.Nome
        Next

        _canFilter = False
        FillComboWithDefault(Me.cmbTurma, t)
        FillComboWithDefaultInteger(Me.cmbProcesso, ht)
        FillComboWithDefault(Me.cmbNome, n)
        _canFilter = True
    End Sub

    Private Sub FillComboWithDefaultInteger(cmb As ComboBox, dic As Dictionary(Of Integer, String))
        Dim lst As List(Of KeyValuePair(Of Integer, String)) = dic.OrderBy(Function(x) x.Key).ToList
        ' Key -2 carries the placeholder text, so IsFilterEmpty recognises it through the combo's
        ' Text.
        lst.Insert(0, New KeyValuePair(Of Integer, String)(-2, _filterEmptyValue))
        cmb.SetDataSource(lst, "Key", "Value")
    End Sub

    Private Sub FillComboWithDefault(cmb As ComboBox, dic As Dictionary(Of String, String))
        Dim lst As List(Of KeyValuePair(Of String, String)) = dic.OrderBy(Function(x) x.Key).ToList
        lst.Insert(0, New KeyValuePair(Of String, String)(_filterEmptyValue, _filterEmptyValue))
        cmb.SetDataSource(lst, "Key", "Value")
    End Sub

    Private Function CreateDictionary(Of TKey, TValue)(firstKey As TKey, firstValue As TValue) As Dictionary(Of TKey, TValue)
        Return New Dictionary(Of TKey, TValue) From {
            {[firstKey], [firstValue]}
        }
    End Function

    Private Function IsFilterEmpty(filter As String) As Boolean
        Return String.IsNullOrWhiteSpace(filter) OrElse filter = _filterEmptyValue
    End Function

    Private Function GetBtnClearFiltros() As Panel
        Dim btnClearFiltros As New Button
        btnClearFiltros.CustomTemplate = "BtLimpar"
        btnClearFiltros.ForceApplyCustomTemplate(True)
        btnClearFiltros.Dock = DockStyle.Fill
        AddHandler btnClearFiltros.Click, AddressOf ClearFiltersEvent

        Dim pnl As New Panel()
        pnl.DockPadding.Left = 2
        pnl.DockPadding.Right = 2
        pnl.DockPadding.Top = 0
        pnl.DockPadding.Bottom = 0
        pnl.Controls.Add(btnClearFiltros)
        Return pnl
    End Function

    ''' <summary>
    ''' ByRef lets BuildGrid pass a field such as cmbTurma and have it hold the new combo, which
    ''' Filter later reads.
    ''' </summary>
    Private Function GetComboboxFiltros(ByRef cmb As ComboBox) As ComboBox
        cmb = New ComboBox() With {.CustomTemplate = "TemporarioComboBox"}
        cmb.ForceApplyCustomTemplate(True)
        cmb.DropDownStyle = ComboBoxStyle.DropDownList
        AddHandler cmb.SelectedValueChanged, AddressOf FilterEvent
        Return cmb
    End Function

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        TryPrintSelected()
    End Sub

    Private Sub JCertificadosSecundarioMassa_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' Defaults the registo de participação choice to "no" when neither option is set.
        If Not rbtnSim.Checked AndAlso Not rbtnNao.Checked Then
            rbtnNao.Checked = True
        End If
        ' The report control is created hidden and added here, so Print relies on Load having run.
        _reportControl = New S17
        _reportControl.Visible = False
        Controls.Add(_reportControl)
    End Sub

    Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
        Dim cb As CheckBox = DirectCast(sender, CheckBox)
        ' Hiding the grid while every checkbox cell is set avoids redrawing it for each row.
        dg.Visible = False
        Dim v As Boolean = cb.Checked
        For Each row As DataGridViewRow In dg.Rows
            row.Cells(0).Value = v
        Next
        dg.Visible = True
    End Sub

    Private Sub ckbModeloAPartir2022_CheckedChanged(sender As Object, e As EventArgs) Handles ckbModeloAPartir2022.CheckedChanged
        ' The 2022 model forces the title option on and Word output, and locks the title group.
        ' Unchecking it unlocks the group but keeps the forced choices.
        gbTitulo.Enabled = Not ckbModeloAPartir2022.Checked
        If ckbModeloAPartir2022.Checked Then
            rbtnSim.Checked = True
            rbtnNao.Checked = False
            rbtDoc.Checked = True
            rbtPDF.Checked = False
        End If
    End Sub
End Class
