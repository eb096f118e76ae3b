' Lists the students returned for a chosen school year in a grid and prints their certificates in
' bulk as DOC or PDF through a hidden report control. Populate builds the grid once, fills the
' year combo and calls LoadRegistos, which fetches and sorts the records and then refills the
' header filter combos and the grid. Filtering works in memory on the cached _registos list and
' rebuilds the grid rows. The _canFilter flag is switched off while the filter combos are refilled
' or reset, so their change events do not filter half-updated state. Before printing, the selected
' students are checked for completion of the 3rd cycle, and printing stops with a warning if any
' have not completed it.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports System.Drawing
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions

Public Class JCertificadosBasicoMassa

  Private _anoLetivo As Integer
  ''' <summary>
  ''' Full list for the current year, sorted by process number and then name. Filter and the
  ''' non-completion warning both read from it.
  ''' </summary>
  Private _registos As New List(Of HabilitacaoService.AlunoTurmaHabilitacoesBasico)
  Private _designAlreadyBuilt As Boolean = False

#Region "Build Design"

  ''' <summary>
  ''' False while the filter combos are being repopulated or reset, so each combo's
  ''' SelectedValueChanged returns without filtering.
  ''' </summary>
  Private _canFilter As Boolean
  Private cmbTurma As ComboBox
  Private cmbProcesso As ComboBox
  Private cmbNome As ComboBox

  Private _reportControl As EB222

  ''' <summary>
  ''' First item in every filter combo, meaning "no filter". IsFilterEmpty treats it the same as
  ''' blank text.
  ''' </summary>
  Private Const _filterEmptyValue As String = " -- "

  ''' <summary>
  ''' Exits on later calls, so the columns and filter combos are created only once.
  ''' GetComboboxFiltros assigns the combo fields by reference before AddGroupedColumns places them
  ''' in pnlFiltros. The column order here must match the value order in FillGrid's Rows.Add and the
  ''' Cells(0) checkbox read in GetSelected.
  ''' </summary>
  Private Sub BuildGrid()
    If _designAlreadyBuilt = True Then Exit Sub

    Dim ColCheckAll As New SemestresDGHelper.Coluna("colCheckAll", " ", 40, Nothing) With {.Tipo = SemestresDGHelper.ColumnType.CheckBox,
                                                                .IsReadonly = False,
                                                                .Alignment = DataGridViewContentAlignment.MiddleCenter}

    Dim listaGrupos = New List(Of SemestresDGHelper.GroupColunas)()

    'Definição do cabeçalho
    listaGrupos.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(ColCheckAll))
    listaGrupos.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetComboboxFiltros(cmbTurma), "colTurma", "Turma", 60, Nothing))
    listaGrupos.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetComboboxFiltros(cmbProcesso), "colProcesso", "Processo", 70, Nothing))
    listaGrupos.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetComboboxFiltros(cmbNome), "colNome", "Nome", 70, Nothing, True, DataGridViewContentAlignment.MiddleLeft))
    listaGrupos.Add(SemestresDGHelper.GroupColunas.SingleColumnGroup(GetBtnClearFiltros(), "colClearFiltros", " ", 28, Nothing))

    dg.Columns.Clear()
    pnlFiltros.Controls.Clear()

    Dim GridHelper As New SemestresDGHelper()
    GridHelper.AddGroupedColumns(dg, pnlFiltros, listaGrupos, False, 23)

    'Conclui a construção do grid
    _designAlreadyBuilt = True
  End Sub

#End Region

#Region "Load"

  Public Sub Populate()
    BuildGrid()
    _anoLetivo = SessionHelper.GetFromSession().AnoLectivo.Inteiro

    'Combo Ano letivo
    Dim anosLetivos = GLOBAL_.AnoLetivoService.GetAnosLectivosAlunosEProfissional().ToList()
    ' The handler is detached while the data source and initial year are set, so LoadRegistos runs
    ' once explicitly rather than also through the event. It is reattached afterwards.
    RemoveHandler cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
    cmbAnoLetivo.SetDataSource(anosLetivos, "Key", "Value")
    cmbAnoLetivo.SelectedValue = _anoLetivo
    LoadRegistos()
    AddHandler cmbAnoLetivo.SelectedValueChanged, AddressOf cmbAnoLetivo_SelectedValueChanged
  End Sub


  Private Sub cmbAnoLetivo_SelectedValueChanged(sender As Object, e As EventArgs)
    If cmbAnoLetivo.SkipSelectedValueChanged(Of Integer)(False) Then Exit Sub
    ' A value of 0 is treated as no year, and the current records stay loaded.
    If CInteger(cmbAnoLetivo.SelectedValue) = 0 Then Exit Sub
    _anoLetivo = CInteger(cmbAnoLetivo.SelectedValue)
    LoadRegistos()
  End Sub

  Private Sub LoadRegistos()
    ' registos carregados da BD..
    _registos = HabilitacaoService.GetAlunosComHabilitacao(_anoLetivo) _
      .OrderBy(Function(x) x.Processo) _
      .ThenBy(Function(x) x.Nome).ToList()

    ' Filters are filled first; with _canFilter off they reset to the sentinel without filtering,
    ' and the grid then shows every record.
    FillFilters(_registos)

    FillGrid(_registos)
  End Sub


#End Region

#Region "DataGrid"

  ''' <summary>
  ''' Rows are rebuilt from scratch with the checkbox unchecked, so changing a filter clears any
  ''' selection. Tag keeps IdAluno for GetSelected. The label shows the count of the list passed in,
  ''' which is the filtered count after filtering.
  ''' </summary>
  Private Sub FillGrid(registos As List(Of HabilitacaoService.AlunoTurmaHabilitacoesBasico))
    dg.Rows.Clear()
    'add rows
    Dim count = registos.Count
    For Each reg In registos
      Dim x = dg.Rows.Add(False, reg.NomeTurma, reg.Processo, reg.Nome)
      dg.Rows(x).Tag = reg.IdAluno
    Next
    lblTotalRegistos.Text = $"Contagem de registos: {count}"
  End Sub

#End Region

#Region "Actions: Print"

  ''' <summary>
  ''' A confirmation is asked only for several students. For example, 3 selected shows the question
  ''' with 3, while 1 selected prints directly.
  ''' </summary>
  Private Sub TryPrintSelected()
    Dim idsAlunos As List(Of Integer) = GetSelected()
    Dim totalSelecao = idsAlunos.Count
    If totalSelecao = 0 Then
      MyMsg.W("Não selecionou nenhum aluno.")
      Exit Sub
    End If
    If totalSelecao > 1 Then
      MyMsg.YN("Imprimir certificados para os {0} alunos selecionados?".FormatWith(totalSelecao), Sub() Print(idsAlunos))
    Else
      Print(idsAlunos)
    End If
  End Sub

  ''' <summary>
  ''' Checks 3rd-cycle completion against the enrolments for all selected ids. If any id fails, the
  ''' matching records from _registos are listed as "process - name" and nothing is printed.
  ''' </summary>
  Private Sub Print(idsAlunos As List(Of Integer))
    Dim alunoSvc As New GLOBAL_.AlunoService()
    Dim matriculasDict = alunoSvc.GetMatriculas3Ciclo(idsAlunos)
    Dim naoConcluiram = alunoSvc.AlunosNaoConcluiram3Ciclo(idsAlunos, matriculasDict)

    If naoConcluiram.Count > 0 Then
      Dim lista = _registos.Where(Function(r) naoConcluiram.Contains(r.IdAluno)).ToList()
      Dim msg = If(naoConcluiram.Count > 1, "Alunos(as) que ainda não completaram o ciclo:", "Aluno(a) que ainda não completou o ciclo:") & Environment.NewLine & Environment.NewLine
      MyMsg.W(msg & String.Join(Environment.NewLine, lista.Select(Function(aluno) $"{aluno.Processo} - {aluno.Nome}")) & Environment.NewLine & Environment.NewLine & "Consultar para cada aluno(a) o preenchimento da data de conclusão (Ano Letivo) do 9º ano em: [Área Administrativa » Alunos » Habilitações].")

      Exit Sub
    End If

    Dim p As New PrePrintDTO
    ' If neither option is checked, p keeps its default extension and format.
    If rbtDoc.Checked Then
      p.Extensao = ".doc"
      p.Formato = InovarMais.Core.Shared.DownloadContentType.Doc
    Else
      If rbtPDF.Checked Then
        p.Extensao = ".pdf"
        p.Formato = InovarMais.Core.Shared.DownloadContentType.Pdf
      End If
    End If

    ' Uses the hidden report control that is created and added in the Load handler.
    _reportControl.PrintAsync(idsAlunos, p)
  End Sub

  Private Function GetSelected() As List(Of Integer)
    Dim ids As New List(Of Integer)
    For Each row As DataGridViewRow In dg.Rows
      ' Only rows currently in the grid are read, so students hidden by a filter are never
      ' selected.
      If CBool(row.Cells(0).Value) Then
        ids.Add(CInt(row.Tag))
      End If
    Next

    Return ids
  End Function

#End Region

#Region "Filters"

  Private Sub FilterEvent(sender As Object, e As EventArgs)
    Filter()
  End Sub

  Private Sub Filter()
    If Not _canFilter Then Exit Sub

    ' Starts as always-true and adds one condition per non-empty combo. For example, class "9A"
    ' plus process 123 keeps only rows matching both.
    Dim predicate As Func(Of HabilitacaoService.AlunoTurmaHabilitacoesBasico, Boolean) = Function(x) True

    If Not IsFilterEmpty(cmbTurma.Text) Then
      predicate = predicate.And(Function(x) x.NomeTurma = cmbTurma.Text)
    End If
    If Not IsFilterEmpty(cmbProcesso.Text) Then
      ' Parsed once into a local, so the lambda compares integers rather than re-reading the combo
      ' text.
      Dim processo = CInteger(cmbProcesso.Text)
      predicate = predicate.And(Function(x) x.Processo = processo)
    End If
    If Not IsFilterEmpty(cmbNome.Text) Then
      predicate = predicate.And(Function(x) x.Nome = cmbNome.Text)
    End If

    FillGrid(_registos.Where(predicate).ToList())
  End Sub

  Private Sub ClearFiltersEvent(sender As Object, e As EventArgs)
    ' Each combo is reset to index 0, the sentinel, with filtering off, and one Filter call then
    ' shows all records.
    _canFilter = False

    For Each c As Control In pnlFiltros.Controls
      Dim cmb = TryCast(c, ComboBox)
      If cmb Is Nothing Then Continue For
      cmb.SelectedIndex = 0
    Next

    _canFilter = True
    Filter()
  End Sub

  ''' <summary>
  ''' The dictionaries remove duplicates by key. A repeated class, number or name just overwrites
  ''' the same entry, so each appears once in its combo.
  ''' </summary>
  Private Sub FillFilters(registos As IEnumerable(Of HabilitacaoService.AlunoTurmaHabilitacoesBasico))
    Dim processos As New Dictionary(Of Integer, String)
    Dim turmas As New Dictionary(Of String, String)
    Dim nomes As New Dictionary(Of String, String)

    For Each reg In registos
      turmas(reg.NomeTurma) = reg.NomeTurma
      processos(reg.Processo) = CStr(reg.Processo)
      nomes(reg.Nome) = reg.Nome
    Next

    _canFilter = False

    FillComboWithDefault(cmbTurma, turmas)
    FillComboWithDefaultInteger(cmbProcesso, processos)
    FillComboWithDefault(cmbNome, nomes)

    _canFilter = True
  End Sub
  Private Sub FillComboWithDefaultInteger(cmb As ComboBox, dic As Dictionary(Of Integer, String))
    ' Sorted by the integer key, so process 9 comes before 10. The sentinel takes key -2 at the
    ' top.
    Dim list = dic.OrderBy(Function(x) x.Key).ToList() : list.Insert(0, New KeyValuePair(Of Integer, String)(-2, _filterEmptyValue))
    cmb.SetDataSource(list, "Key", "Value")
  End Sub
  Private Sub FillComboWithDefault(cmb As ComboBox, dic As Dictionary(Of String, String))
    ' Key and value are the same text, and the sentinel is inserted at index 0 after sorting.
    Dim list = dic.OrderBy(Function(x) x.Key).ToList() : list.Insert(0, New KeyValuePair(Of String, String)(_filterEmptyValue, _filterEmptyValue))
    cmb.SetDataSource(list, "Key", "Value")
  End Sub

  Private Function CreateDictionary(Of TKey, TValue)(firstKey As TKey,
                                                     firstValue As TValue) As Dictionary(Of TKey, TValue)
    Dim d = New Dictionary(Of TKey, TValue)
    d.Add(firstKey, firstValue)
    Return d
  End Function

  Private Function IsFilterEmpty(filter As String) As Boolean
    Return String.IsNullOrWhiteSpace(filter) OrElse filter = _filterEmptyValue
  End Function

  ''' <summary>
  ''' The clear button fills a panel with 2-pixel side padding, which sits in the last header cell
  ''' and resets all filter combos.
  ''' </summary>
  Private Function GetBtnClearFiltros() As Panel
    Dim btn As New Button With {
      .CustomTemplate = "BtLimpar"
    }
    btn.ForceApplyCustomTemplate(True)
    btn.Dock = DockStyle.Fill
    AddHandler btn.Click, AddressOf ClearFiltersEvent

    Dim panel As New Panel
    panel.DockPadding.Left = 2
    panel.DockPadding.Right = 2
    panel.DockPadding.Top = 0
    panel.DockPadding.Bottom = 0
    panel.Controls.Add(btn)

    Return panel
  End Function

  ''' <summary>
  ''' ByRef lets the caller's field receive the new combo. DropDownList limits Text to listed items,
  ''' which Filter compares directly against the records.
  ''' </summary>
  Private Function GetComboboxFiltros(ByRef cmb As ComboBox) As ComboBox
    cmb = New ComboBox With {
      .CustomTemplate = "TemporarioComboBox"
    }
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
  ''' The report control is created invisible on load. Print depends on it being set before any
  ''' print request.
  ''' </summary>
  Private Sub JCertificadosSecundarioMassa_Load(sender As Object, e As EventArgs) Handles Me.Load
    _reportControl = New EB222
    _reportControl.Visible = False
    Controls.Add(_reportControl)
  End Sub

  Private Sub chkSelectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectAll.CheckedChanged
    Dim sel = CType(sender, CheckBox)
    ' The grid is hidden while every visible row's checkbox is set to the new state, then shown
    ' again.
    dg.Visible = False
    Dim x = sel.Checked
    For Each r As DataGridViewRow In dg.Rows
      r.Cells(0).Value = x
    Next
    dg.Visible = True
  End Sub

End Class
