' Builds a professional-course evaluation grid ("pauta") of module grades recorded between two
' dates, for one or more classes, as PDF or Word pages. Print gathers the selected classes, school
' settings and session texts into fields, then shows a parameter dialog whose PodeImprimir
' callback is ImprimeMapa014c. That callback stores the dialog options and starts GeraMapa as an
' asynchronous task, with MostraResultados as its second callback. GeraMapa walks each class,
' resolves its year classes, builds the discipline and grade lists, and slices the grid into
' fixed-width pages, each rendered and added by ImprimePautaAvaliacaoPeriodica. MostraResultados
' then shows the error left in _ErroBarraProgresso or publishes the pages into _pdf.
Imports System.Data
Imports System.Drawing
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Relatorios.Profissional
Imports Relatorios.Profissional.P14
Imports InovarMais.Reporting
Imports InovarDal

Public Class P014c
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed on to PublishWithFileName; the parameterless Print sets it to True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes returned by PublishWithFileName in MostraResultados and exposed through the PDF
    ''' property; Nothing until a run publishes.
    ''' </summary>
    Private _pdf As Byte()

    Private _MyApp As ApplicationHelper
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New CursoService

    ''' <summary>
    ''' Discipline keys in the form "Pk_Disciplina#sigla#ID_ComponenteFormacao", ordered by Ordem
    ''' and rebuilt per class by GetListaDisciplinas.
    ''' </summary>
    Private _ListaDisciplinas As New List(Of String)
    ''' <summary>
    ''' One '#'-separated header entry per grid column; ImprimePautaAvaliacaoPeriodica reads fields
    ''' 1, 3 and 4 as discipline, module and grade. "0##0##" entries fill unused columns and give
    ''' empty header fields.
    ''' </summary>
    Private _ListaNotas As New List(Of String)
    Private _Turmas As New List(Of Integer)
    ''' <summary>
    ''' IDs of the year classes (1st to 3rd) that survived the date check for the class being
    ''' processed; filled by GetListaDisciplinas.
    ''' </summary>
    Private _ListaTFinal As New List(Of Integer)
    Private _DataInicio As Date = Nothing
    Private _DataFim As Date = Nothing
    Private _TodosAlunos As Boolean = False
    Private _LFaltas As New List(Of Integer)

    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _IDDaEscola As Integer = 0
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _PeriodoAtivoTexto As String = ""
    Private _EscolaConcelhoFreguesiaImprimir As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _IncluirNotasEquivalencia As Boolean = False
    Private _ImprimirPeriodoAtivo As Boolean = False
    Private _ImpEmWord As Boolean = False
    Private _MostraAverbamento As Boolean = False
    Private _SoNotasNoIntervalo As Boolean = False
    ''' <summary>
    ''' Print replaces this with the orientador title for schools whose NIF is in the contexto
    ''' empresarial list; the footer uses it without the colon when the class has no title of its
    ''' own.
    ''' </summary>
    Private _TituloDT As String = "O(A) Diretor(a) de Turma:"
    Private _AnoCurricular123 As Boolean = False
    Private _SemRegistoFaltas As Boolean = False
    Private _IncluirFCT As Boolean = False
    Private _extensao As Object = ""
    Private _tipo As DownloadContentType
    Private _ModulosTodosAnos As Boolean
    Private _EscondeNomeAluno As Boolean = False
    Private _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P014c"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação entre datas"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Resets every per-run list and value here, so a button reused for a second report never
        ' carries grades or class IDs from the previous run.
        _send = send
        Dim MyApp = ApplicationHelper.GetFromApplication
        _MyApp = MyApp
        Dim sess = SessionHelper.GetFromSession

        _Turmas = New List(Of Integer)
        ' A single class selected without filling the Turmas dictionary is added to it, so the
        ' loop below sees at least that class.
        If sess.Report.Turmas.Count = 0 AndAlso sess.Report.FK_Turma <> 0 Then
            sess.Report.Turmas.Add(sess.Report.FK_Turma, sess.Report.Nome_Turma)
        End If
        For Each ItemTurma As KeyValuePair(Of Integer, String) In sess.Report.Turmas
            ' Duplicate class IDs are dropped, so no class is printed twice.
            If Not _Turmas.Contains(ItemTurma.Key) Then _Turmas.Add(ItemTurma.Key)
        Next

        _ListaDisciplinas = New List(Of String)
        _ListaNotas = New List(Of String)
        _ListaTFinal = New List(Of Integer)
        _DataInicio = Nothing
        _DataFim = Nothing
        ' Nothing on a Boolean is False.
        _TodosAlunos = Nothing
        _LFaltas = New List(Of Integer)

        _ConfigOrdemNAturalModulos = MyApp.Config_profissional.ConfigOrdemNAturalModulos
        _IDDaEscola = MyApp.Escola.ID
        _OrdemPautaAlfabetica = MyApp.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = MyApp.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = MyApp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = MyApp.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sess.AnoLectivoProfissional.AnoLectivoTexto
        _EscolaConcelhoFreguesiaImprimir = MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _PeriodoAtivoTexto = sess.AnoLectivoProfissional.AnoLectivoPeriodoActivoTexto
        _EscolaNomeCargoOrgaoGestao = MyApp.Escola.TipoOrgaoGestao
        _LicenciadoNosRelatorios = MyApp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = MyApp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = MyApp.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = MyApp.Config_profissional.AnoCurricular123
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(MyApp.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a):"
        End If

        ' With AnoLectivoInteiro N, the dialog allows dates from 1 September of N to 31 August of
        ' N+1; since & binds looser than +, N+1 is computed before the concatenation.
        Dim frmParam As New JEscolherDadosP014c With {
            .Data_Minima = CDateMinha("01-09-" & sess.AnoLectivoProfissional.AnoLectivoInteiro),
            .Data_Maxima = CDateMinha("31-08-" & sess.AnoLectivoProfissional.AnoLectivoInteiro + 1)
            }

        Dim DisplayPeriodoAtivo As Boolean = False
        ' Semester schools take the active moment from the first selected class's momentos config
        ' and leave the flag False when no config exists; other schools compare the session's
        ' active period with 3.
        If Vars.SingularCases.EscolaUsaSemestres(sess.AnoLectivoProfissional.AnoLectivoInteiro) Then
            Dim momentosDeAvaliacaoHelper = New MomentosDeAvaliacaoHelper(_Turmas.FirstOrDefault, AppItem.Profissional)
            If momentosDeAvaliacaoHelper.HasConfig Then DisplayPeriodoAtivo = momentosDeAvaliacaoHelper.GetMomentoAtivo.PeriodoClassico = 3
        Else
            DisplayPeriodoAtivo = (sess.AnoLectivoProfissional.AnoLectivoPeriodoActivo = 3)
        End If

        frmParam.PopulateForm(DisplayPeriodoAtivo)
        ' The dialog calls ImprimeMapa014c with the chosen options; nothing is generated until it
        ' does.
        frmParam.PodeImprimir = AddressOf ImprimeMapa014c
        frmParam.ShowDialog()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is listed, False by default, so callers can index any
            ' key; only Turma and Turmas are requested.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(item) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Turmas) = True
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ProfissionaisNaoSeSabeOAno}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Shortcut that always sends the result.
    ''' </summary>
    Public Sub Print()
        Print(True)
    End Sub

#Region " Calcular o grid "
    ''' <summary>
    ''' Copies the dialog options into fields because GeraMapa runs as an async task with no
    ''' parameters and reads everything from them.
    ''' </summary>
    Private Sub ImprimeMapa014c(DataInicio As Date,
                                DataFim As Date,
                                LFaltas As List(Of Integer),
                                IncluirNotasEquivalencia As Boolean,
                                ImprimirPeriodo As Boolean,
                                EmWord As Boolean,
                                ModulosTodosAnos As Boolean,
                                MostraAverbamento As Boolean,
                                SoNotasNoIntervalo As Boolean,
                                SemRegistoFaltas As Boolean,
                                IncluirFCT As Boolean,
                                EscondeNomeAluno As Boolean)
        Me.Cursor = Cursors.WaitCursor
        Dim sess = SessionHelper.GetFromSession
        _DataInicio = DataInicio
        _DataFim = DataFim
        _LFaltas = LFaltas
        _IncluirNotasEquivalencia = IncluirNotasEquivalencia
        _ImprimirPeriodoAtivo = ImprimirPeriodo
        _ImpEmWord = EmWord
        _MostraAverbamento = MostraAverbamento
        _SoNotasNoIntervalo = SoNotasNoIntervalo
        _SemRegistoFaltas = SemRegistoFaltas
        _IncluirFCT = IncluirFCT
        _ModulosTodosAnos = ModulosTodosAnos
        _EscondeNomeAluno = EscondeNomeAluno

        ' The content type and extension chosen here are used only at publish time in
        ' MostraResultados; ImprimePautaAvaliacaoPeriodica also compares _tipo with
        ' DownloadContentType.Pdf.
        If EmWord Then
            _tipo = DownloadContentType.MsWord
            _extensao = ".docx"
        Else
            _tipo = DownloadContentType.PdfReport
            _extensao = ".pdf"
        End If

        Me.Cursor = Cursors.Default


        ' GeraMapa does the work; MostraResultados is passed as the second delegate and reads the
        ' error text or pages GeraMapa leaves behind.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Merges the disciplines of the up to three year classes of one course into _ListaDisciplinas,
    ''' sorted by Ordem. An ID of 0 skips that year; each nonzero ID is also appended to
    ''' _ListaTFinal. Discipline 323 is left out unless _IncluirFCT is set.
    ''' </summary>
    Private Sub GetListaDisciplinas(ByVal IDTurma1Ano As Integer, ByVal IDTurma2Ano As Integer, ByVal IDTurma3Ano As Integer)
        Dim vListaTemp As New List(Of Tuple(Of String, Integer))

        Dim ListaDisciplinasTurma1Ano As New List(Of DTODisciplinasTurma)
        If IDTurma1Ano <> Nothing Then
            _ListaTFinal.Add(IDTurma1Ano)
            ' The first year adds its disciplines without a duplicate check, so later years are
            ' compared against its keys.
            ListaDisciplinasTurma1Ano = ServicoTurma.DaListaDisciplinasTurma(IDTurma1Ano, 1D, False)
            For Each Disciplina As DTODisciplinasTurma In ListaDisciplinasTurma1Ano
                If _IncluirFCT Then
                    vListaTemp.Add(Tuple.Create(Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao, Disciplina.Ordem))
                Else
                    If Disciplina.Pk_Disciplina <> 323 Then
                        vListaTemp.Add(Tuple.Create(Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao, Disciplina.Ordem))
                    End If
                End If
            Next
        End If

        If IDTurma2Ano <> Nothing Then
            _ListaTFinal.Add(IDTurma2Ano)
            Dim ListaDisciplinasTurma2Ano As List(Of DTODisciplinasTurma) = ServicoTurma.DaListaDisciplinasTurma(IDTurma2Ano, 1D, False)
            For Each Disciplina As DTODisciplinasTurma In ListaDisciplinasTurma2Ano
                Dim code As String = Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao
                If _IncluirFCT Then
                    ' Later years add a discipline only when no listed key already equals
                    ' its code. A discipline taught in several years therefore appears once,
                    ' with the Ordem of the first year that has it.
                    If vListaTemp.Where(Function(x) x.Item1 = code).Count = 0 Then
                        vListaTemp.Add(Tuple.Create(code, Disciplina.Ordem))
                    End If
                Else
                    If Disciplina.Pk_Disciplina <> 323 Then
                        If vListaTemp.Where(Function(x) x.Item1 = code).Count = 0 Then
                            vListaTemp.Add(Tuple.Create(code, Disciplina.Ordem))
                        End If
                    End If
                End If

            Next
        End If

        If IDTurma3Ano <> Nothing Then
            _ListaTFinal.Add(IDTurma3Ano)
            Dim ListaDisciplinasTurma3Ano As List(Of DTODisciplinasTurma) = ServicoTurma.DaListaDisciplinasTurma(IDTurma3Ano, 1D, False)
            For Each Disciplina As DTODisciplinasTurma In ListaDisciplinasTurma3Ano
                Dim code As String = Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao
                If _IncluirFCT Then
                    If vListaTemp.Where(Function(x) x.Item1 = code).Count = 0 Then
                        vListaTemp.Add(Tuple.Create(code, Disciplina.Ordem))
                    End If
                Else
                    If Disciplina.Pk_Disciplina <> 323 Then
                        If vListaTemp.Where(Function(x) x.Item1 = code).Count = 0 Then
                            vListaTemp.Add(Tuple.Create(code, Disciplina.Ordem))
                        End If
                    End If
                End If
            Next
        End If

        ' OrderBy is stable, so disciplines with the same Ordem keep the order in which the years
        ' added them.
        For Each disciplina In vListaTemp.OrderBy(Function(x) x.Item2)
            _ListaDisciplinas.Add(disciplina.Item1)
        Next
    End Sub

    ''' <summary>
    ''' Runs on the async task. Per class it resolves the three year classes, fetches grade headers
    ''' and the grid, then prints one page or several. Any exception becomes the error text, and the
    ''' task is always marked finished.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Dim ServicoWebTurma As New TurmaWebService()
        Dim TemDados As Boolean = False
        Try
            Dim DTGrid As DataTable = Nothing

            For Each IDTurma As Integer In _Turmas

                ' The lists are shared fields, so they are cleared for every class; otherwise one
                ' class's disciplines and grades would flow into the next class's grid.
                _ListaTFinal.Clear()
                _ListaDisciplinas.Clear()
                _ListaNotas.Clear()

                ' Indexes 0, 1 and 2 are read directly, so the service must return three entries,
                ' one per curricular year, with 0 for a year that has no class.
                Dim TurmasDoCurso As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(IDTurma, _IDDaEscola)

                Dim IDTurma1ano As Integer = TurmasDoCurso.Item(0)
                Dim IDTurma2ano As Integer = TurmasDoCurso.Item(1)
                Dim IDTurma3ano As Integer = TurmasDoCurso.Item(2)

                ' Unless modules of all years are requested, a year class outside the chosen dates
                ' is dropped by setting its ID to 0.
                If Not _ModulosTodosAnos Then
                    If Not ServicoWebTurma.CheckTurmaPertenceAsDatas(IDTurma1ano, _DataInicio, _DataFim) Then IDTurma1ano = Nothing
                    If Not ServicoWebTurma.CheckTurmaPertenceAsDatas(IDTurma2ano, _DataInicio, _DataFim) Then IDTurma2ano = Nothing
                    If Not ServicoWebTurma.CheckTurmaPertenceAsDatas(IDTurma3ano, _DataInicio, _DataFim) Then IDTurma3ano = Nothing
                End If

                ' Nothing here means 0, the ID of a year with no class. A class with no year
                ' left is skipped; the error is left for MostraResultados only when no class has one.
                If IDTurma1ano = Nothing And IDTurma2ano = Nothing And IDTurma3ano = Nothing Then
                    Me.Cursor = Cursors.Default
                    Continue For
                Else
                    ' Set as soon as any year remains, even if its grid later turns out empty, so
                    ' an empty grid alone does not produce the "no data" message.
                    TemDados = True
                    GetListaDisciplinas(IDTurma1ano, IDTurma2ano, IDTurma3ano)

                    Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
                    Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
                    Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)

                    ' The grade header list is built first and then passed to the grid query, so
                    ' header entries and grid columns come from the same list.
                    _ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas_014b(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, True, _ConfigOrdemNAturalModulos, _IncluirNotasEquivalencia, False, _IncluirFCT)
                    If _SemRegistoFaltas Then
                        ' Removing the entries marked "#Flts#" before the grid is built keeps
                        ' those absence columns out of the grid too, so headers stay aligned with
                        ' columns.
                        _ListaNotas.RemoveAll(Function(x) x.Contains("#Flts#"))
                    End If
                    DTGrid = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica_014b(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, _DataInicio, _DataFim, _ConfigOrdemNAturalModulos, _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _LFaltas, _IncluirNotasEquivalencia, _MostraAverbamento, _SoNotasNoIntervalo, False, _EscondeNomeAluno, IDTurma)

                    ' An empty grid skips this class without an error, so the remaining
                    ' classes are still processed and built pages are published.
                    If DTGrid.Rows.Count = 0 Then
                        Continue For
                    End If

                    ' Side table holding each student's averbamento text keyed by NumProcesso.
                    ' Campo1 is removed from the grid so only the two fixed columns and the grade
                    ' columns are counted; TrataAverbamento adds it back to each page.
                    Dim DTAverbamento As New DataTable()
                    DTAverbamento.Columns.Add("NumProcesso", GetType(Integer))
                    DTAverbamento.Columns.Add("Campo1", GetType(String))
                    DTAverbamento.AcceptChanges()
                    If _MostraAverbamento Then
                        For Each DR As DataRow In DTGrid.Rows
                            DTAverbamento.Rows.Add(DR.Item("NumProcesso"), DR.Item("Campo1"))
                        Next
                        DTAverbamento.AcceptChanges()
                        DTGrid.Columns.Remove("Campo1")
                        DTGrid.AcceptChanges()
                    End If

                    ' A page holds 46 grade columns, Campo3 to Campo48, with 46 header entries.
                    ' With averbamento the page gives up two columns to Campo1, leaving 44 columns
                    ' up to Campo46.
                    Dim ntotalDisciplinasPorPagina As Integer = 46
                    Dim ultimoCampoPorPagina As Integer = 48
                    Dim ultimoCampoPorPagina2 As Integer = 49
                    Dim MaxDisciplinaPorPagina As Integer = 45
                    If _MostraAverbamento Then
                        ntotalDisciplinasPorPagina = 44
                        ultimoCampoPorPagina = 46
                        ultimoCampoPorPagina2 = 47
                        MaxDisciplinaPorPagina = 43
                    End If

                    ' All columns except the first two are grade columns named Campo3 onwards.
                    Dim totalDisciplinas As Integer = DTGrid.Columns.Count - 2
                    Dim totalCamposA As Integer = 0
                    If totalDisciplinas <= ntotalDisciplinasPorPagina Then
                        ' Single-page case: pads with "--" columns up to the last field of the
                        ' page, with one "0##0##" header per padded column. For example, 40 grade
                        ' columns (Campo3–Campo42) get Campo43–Campo48 added and six empty
                        ' headers.
                        For totalCamposA = totalDisciplinas + 3 To ultimoCampoPorPagina
                            DTGrid.Columns.Add("Campo" & totalCamposA, GetType(String))
                            DTGrid.AcceptChanges()
                            For Each DR As DataRow In DTGrid.Rows
                                DR.Item("Campo" & totalCamposA) = "--"
                                DR.AcceptChanges()
                            Next
                            _ListaNotas.Add("0##0##")
                        Next
                        If _MostraAverbamento Then TrataAverbamento(DTGrid, DTAverbamento)
                        ImprimePautaAvaliacaoPeriodica(DTGrid, _ListaNotas, IDTurma, NomeTurma, _DataInicio.ToShortDateString, _DataFim.ToShortDateString, AnoInicioFim, NomeCurso)

                    Else
                        ' Multi-page case: for example, 100 grade columns without averbamento give
                        ' Ceiling(100/46) = 3 pages.
                        Dim nrPaginas As Integer = CInteger(Math.Ceiling(totalDisciplinas / ntotalDisciplinasPorPagina))
                        Dim listaTotalCamposPorPag As New Dictionary(Of Integer, Integer)
                        ' First grade column of each page: Campo3, then steps of 46 (49, 95…) or
                        ' 44 with averbamento (47, 91…). Only keys 1 to 6 exist, so at most six
                        ' pages are printed per class.
                        listaTotalCamposPorPag.Add(1, 3)
                        listaTotalCamposPorPag.Add(2, If(_MostraAverbamento, 47, 49))
                        listaTotalCamposPorPag.Add(3, If(_MostraAverbamento, 91, 95))
                        listaTotalCamposPorPag.Add(4, If(_MostraAverbamento, 135, 141))
                        listaTotalCamposPorPag.Add(5, If(_MostraAverbamento, 179, 187))
                        listaTotalCamposPorPag.Add(6, If(_MostraAverbamento, 223, 233))

                        For Each IdxPag In listaTotalCamposPorPag.Keys
                            If IdxPag <= nrPaginas Then 'imprime apenas as páginas necessárias
                                ' Each page works on a copy of the full grid and removes the grade
                                ' columns outside its range, leaving DTGrid intact for the next
                                ' page.
                                Dim DTPag As DataTable = DTGrid.Copy
                                Dim ListaPagina As New List(Of String)

                                For nColuna = 2 + 1 To totalDisciplinas + 2
                                    If nColuna < listaTotalCamposPorPag(IdxPag) Or nColuna > listaTotalCamposPorPag(IdxPag) + ntotalDisciplinasPorPagina Then
                                        DTPag.Columns.Remove("Campo" & nColuna)
                                    End If
                                Next
                                DTPag.AcceptChanges()

                                If totalCamposA <> 1 Then
                                    ' Renumbers the surviving grade columns from Campo3 so every
                                    ' page has the column names the report layout expects,
                                    ' whatever its range in the full grid.
                                    For i = 2 To DTPag.Columns.Count - 1
                                        DTPag.Columns(i).ColumnName = "Campo" & i + 1
                                    Next
                                    DTPag.AcceptChanges()
                                End If

                                ' If the page has the two fixed columns plus k grade columns,
                                ' Count+1 is k+3, so this adds Campo(k+3) up to the last field
                                ' with "--"; a short last page is padded to full width.
                                For i = DTPag.Columns.Count + 1 To ultimoCampoPorPagina 'colunas adicionais para igualar as restantes 
                                    DTPag.Columns.Add("Campo" & i, GetType(String))
                                    DTPag.AcceptChanges()
                                    For Each DR As DataRow In DTPag.Rows
                                        DR.Item("Campo" & i) = "--"
                                        DR.AcceptChanges()
                                    Next
                                Next

                                ' Takes MaxDisciplinaPorPagina+1 entries (46, or 44 with
                                ' averbamento) from the front of _ListaNotas, consuming them, so
                                ' the next page starts where this one stopped. Once the list is
                                ' empty, Item(0) throws and an empty "0##0##" header is used.
                                For i = 0 To MaxDisciplinaPorPagina
                                    Try
                                        ListaPagina.Add(_ListaNotas.Item(0))
                                        _ListaNotas.RemoveAt(0)
                                    Catch ex As Exception
                                        ListaPagina.Add("0##0##")
                                    End Try
                                Next

                                If _MostraAverbamento Then TrataAverbamento(DTPag, DTAverbamento)
                                ImprimePautaAvaliacaoPeriodica(DTPag, ListaPagina, IDTurma, NomeTurma, _DataInicio.ToShortDateString, _DataFim.ToShortDateString, AnoInicioFim, NomeCurso)
                            End If
                        Next
                    End If
                End If
            Next
            ' Only when no class had any year left in the date range.
            If Not TemDados Then
                _ErroBarraProgresso = "Não existem dados para este intervalo de datas."
            End If

        Catch ex As Exception
            ' The full exception text is shown to the user by MostraResultados instead of
            ' publishing.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' In Finally, so the task is marked finished on success, on "no data" and on
            ' exceptions alike.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    Private Sub MostraResultados()
        ' Any non-blank error text stops publishing; otherwise every page added by GeraMapa is
        ' published under the short report name and kept in _pdf.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            Me.Cursor = Cursors.WaitCursor
            _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Renders one page: builds the title and footer data, converts the page's header entries into
    ''' numbered header fields, creates the P14 report in the normal or averbamento layout, binds DT
    ''' and adds the page.
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodica(DT As DataTable, ListaNotas As List(Of String),
                                               IDTurma As Integer, NomeTurma As String,
                                               DataInicio As String, DataFim As String,
                                               AnoInicioFim As String, NomeCurso As String)

        Dim ServicoUtil As New InovarServices.GLOBAL_.UtilService
        Dim PeriodoAtivo As String = ""

        ' Semester schools take the active moment's Designacao for the class's school year; other
        ' schools use the session's active period text. Either is wrapped in parentheses.
        If _ImprimirPeriodoAtivo Then
            If Vars.SingularCases.EscolaUsaSemestres(New InovarProfissionalDAL.DAL.Turma(IDTurma).AnoLectivo) Then
                Dim momentosDeAvaliacaoHelper = New MomentosDeAvaliacaoHelper(IDTurma, AppItem.Profissional)
                PeriodoAtivo = "(" & momentosDeAvaliacaoHelper.GetMomentoAtivo.Designacao & ")"
            Else
                PeriodoAtivo = "(" & _PeriodoAtivoTexto & ")"
            End If
        End If

        Dim FooterData As FooterDataPautaFrequencia = Me.GetFooterDataPautaFrequencia(IDTurma)

        Dim CParamentros As New P14.Construtor With {
             .NomeEscola = _EscolaNomeEscolaImpressao,
             .NomeCurso = NomeCurso,
             .AnoInicioFim = AnoInicioFim,
             .NomeTurma = NomeTurma,
             .AnoLetivo = _AnoLectivoTexto,
             .Periodo = "De " & DataInicio & " até " & DataFim,
             .Periodo2 = PeriodoAtivo,
             .LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir,
             .CargoDireccao = FooterData.OrgaoGestao,
             .NomeDireccao = FooterData.NomeOrgaoGestao,
             .TituloDT = FooterData.TituloDocente,
             .NomeDT = FooterData.DT,
             .TituloSecretario = FooterData.TituloSecretario,
             .NomeSecretario = FooterData.Secretario,
             .TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", ""),
             .NomeMod = "Mod. P014c",
             .EscondeSecretario = FooterData.EscondeSecretario,
             .EscondeDT = FooterData.EscondeDT,
             .EscondeDiretor = FooterData.EscondeDiretor,
             .Legenda = ReportingHelper.GetLegenda_P014()
            }
        Dim dictHeader As New Dictionary(Of String, Object)
        ' Header keys start at 3 to match column names: entry i describes column Campo(i+3).
        ' "0##0##" splits into "0", "", "0", "", "", giving empty discipline, module and grade
        ' fields.
        For i = 0 To ListaNotas.Count - 1
            Dim SplitTemp = Split(ListaNotas(i), "#")
            dictHeader.Add("Disciplina" & i + 3, SplitTemp(1))
            dictHeader.Add("Modulo" & i + 3, SplitTemp(3))
            dictHeader.Add("Nota" & i + 3, SplitTemp(4))
            ' A column is flagged as carrying an absence mark when its entry contains "#Flts#",
            ' "#FJ#" or "#FI#".
            dictHeader.Add("ComFaltaNota" & i + 3, (ListaNotas(i).Contains("#Flts#") OrElse ListaNotas(i).Contains("#FJ#") OrElse ListaNotas(i).Contains("#FI#")))
        Next


        Dim Cabecalho As New P14.Cabecalho
        ' Fills Cabecalho from the dictionary, so the key names above must match what that call
        ' maps onto Cabecalho.
        ServicoUtil.SetValuesOfDictionaryTo(dictHeader, Cabecalho)

        Dim emPdf As Boolean = (_tipo = DownloadContentType.Pdf)

        ' The layout follows _MostraAverbamento, matching the narrower column count chosen in
        ' GeraMapa.
        Dim report As New P14(CParamentros, If(_MostraAverbamento, P14.TipoRelatorio.PautaPeriodicaProfissionalComAverbamento, P14.TipoRelatorio.PautaPeriodicaProfissional), emPdf)
        report.SetToReport(DT, Cabecalho)
        AddPage(report, _tipo, False)
    End Sub

    ''' <summary>
    ''' Footer titles, names and visibility flags for a class. Class 0 gets a default object with no
    ''' titles or names and all hide flags False.
    ''' </summary>
    Private Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia
        Dim result = New FooterDataPautaFrequencia
        If pkTurma = 0 Then
            Return result
        Else
            Dim svTurma = New InovarServices.EnsinoBasico.TurmaService
            Dim serviceUtil = New InovarServices.GLOBAL_.UtilService()
            ' Per-class print settings supply custom titles and on/off flags. Each blank title
            ' falls back to a default: "O(A) Secretário(a)", _TituloDT without its colon, or "O(A)
            ' " plus the school's management body type.
            Dim cfgImpr = CType(New InovarServices.DadosExtraTurmaProfissionalService(), InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)
            Dim prof = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)
            If prof IsNot Nothing Then
                ' Names are passed through ReduzNomeEColocaPriLetraMaiuscula only when present;
                ' otherwise they are left blank instead of failing on an empty name.
                result.DT = If(Not String.IsNullOrWhiteSpace(prof.diretorTurmaNome), serviceUtil.ReduzNomeEColocaPriLetraMaiuscula(prof.diretorTurmaNome), "")
                result.Secretario = If(Not String.IsNullOrWhiteSpace(prof.secretarioNome), serviceUtil.ReduzNomeEColocaPriLetraMaiuscula(prof.secretarioNome), "")
            End If

            result.TituloSecretario = If(Not String.IsNullOrWhiteSpace(cfgImpr.Secretario), "O(A) " & cfgImpr.Secretario, "O(A) Secretário(a)")
            result.TituloDocente = If(Not String.IsNullOrWhiteSpace(cfgImpr.DT), cfgImpr.DT, _TituloDT.TrimEnd(":"c))
            result.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(cfgImpr.Diretor), cfgImpr.Diretor, "O(A) " & _MyApp.Escola.TipoOrgaoGestao)
            result.NomeOrgaoGestao = serviceUtil.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)
            ' Each hide flag is the negation of the matching "active" setting.
            result.EscondeData = Not cfgImpr.DataAtiva
            result.EscondeDiretor = Not cfgImpr.DiretorAtivo
            result.EscondeDT = Not cfgImpr.DTAtivo
            result.EscondeSecretario = Not cfgImpr.SecretarioAtivo
        End If

        Return result
    End Function

    ''' <summary>
    ''' Re-adds Campo1 to a page table and fills each row with the averbamento text stored for its
    ''' NumProcesso. It must run after paging, because GeraMapa removed Campo1 so it would not count
    ''' as a grade column.
    ''' </summary>
    Private Sub TrataAverbamento(DT As DataTable, DTAverbamento As DataTable)
        DT.Columns.Add("Campo1", GetType(String))

        For Each DR As DataRow In DT.Rows
            Dim drAverbamento As DataRow() = DTAverbamento.Select("NumProcesso = " & CInteger(DR.Item("NumProcesso")) & "")
            If drAverbamento IsNot Nothing Then
                DR.Item("Campo1") = drAverbamento(0).Item("Campo1")
                DR.AcceptChanges()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Carries footer values from GetFooterDataPautaFrequencia into the P14.Construtor parameters.
    ''' </summary>
    Private Class FooterDataPautaFrequencia
        Property TituloSecretario As String
        Property Secretario As String
        Property TituloDocente As String
        Property DT As String
        Property OrgaoGestao As String
        Property NomeOrgaoGestao As String
        Property EscondeData As Boolean
        Property EscondeDiretor As Boolean
        Property EscondeDT As Boolean
        Property EscondeSecretario As Boolean
    End Class
#End Region
End Class
