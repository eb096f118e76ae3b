' Builds a class evaluation sheet for a chosen date range, with absence marks, as PDF or Word, for
' one or more vocational classes. Print copies school and session settings into fields and opens a
' dialog whose confirm callback, ImprimeMapa014d, stores the chosen options and starts
' GeraRelatorio as an async task, with MostraResultado run when it ends. For each class,
' GeraRelatorio keeps the course's curricular-year classes that fall inside the dates and builds
' the subject and grade-column lists. It then splits wide tables into pages with a fixed column
' count. Each page is added by ImprimePautaAvaliacaoPeriodica, and MostraResultado publishes them
' all together unless an error text was set.
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico.TurmaService
Imports Inovarmais.Web.Profissional
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico.DadosExtraAnoService
Imports InovarServices.EnsinoBasico.SingularCases
Imports InovarServices.GLOBAL_

Imports Newtonsoft.Json

''' <summary>
''' Report button whose state lives in instance fields. Print must run before the async generation,
''' because the footer and page code read _MyApp and the settings that Print copies in.
''' </summary>
Public Class P014d
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName in MostraResultado. The parameterless Print sets it to True.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds what PublishWithFileName returns, and is exposed through the PDF property. It stays
    ''' Nothing until a run publishes without error.
    ''' </summary>
    Dim _pdf As Byte()
    ''' <summary>
    ''' Set by Print and read later by GetFooterDataPautaFrequencia for the management body title
    ''' and name.
    ''' </summary>
    Dim _MyApp As ApplicationHelper
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService

    Public Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P014d"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação entre datas (com FJ / FI)"
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' When the session report has no class list but has a single class, that class is added first.
    ''' The keys are then copied into _Turmas without duplicates, so each class is printed once even
    ''' if listed twice.
    ''' </summary>
    Public Shadows Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Dim MyApp = ApplicationHelper.GetFromApplication
        _MyApp = MyApp
        Dim h = SessionHelper.GetFromSession
        _Turmas = New List(Of Integer)
        If h.Report.Turmas.Count = 0 AndAlso h.Report.FK_Turma <> 0 Then h.Report.Turmas.Add(h.Report.FK_Turma, h.Report.Nome_Turma)
        For Each vez In h.Report.Turmas
            If Not _Turmas.Contains(vez.Key) Then _Turmas.Add(vez.Key)
        Next

        ' Resets every per-run option before the dialog opens, so values from an earlier run on
        ' the same button do not leak into this one.
        _ListaDisciplinas = New List(Of String)
        _ListaNotas = New List(Of String)
        _ListaTFinal = New List(Of Integer)
        _DataInicio = Nothing
        _DataFim = Nothing
        _TodosAlunos = False
        _LFaltas = New List(Of Integer)
        _JuntarFDcomFJ = False
        _JuntarFIcomFD = False
        _ConfigOrdemNAturalModulos = MyApp.Config_profissional.ConfigOrdemNAturalModulos
        _IDDaEscola = MyApp.Escola.ID
        _OrdemPautaAlfabetica = MyApp.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = MyApp.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = MyApp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = MyApp.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = h.AnoLectivoProfissional.AnoLectivoTexto
        _EscolaConcelhoFreguesiaImprimir = MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _EscolaNomeCargoOrgaoGestao = MyApp.Escola.TipoOrgaoGestao
        _LicenciadoNosRelatorios = MyApp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = MyApp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = MyApp.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricualar123 = MyApp.Config_profissional.AnoCurricular123

        'NOTA: Estas são condições utilizadas para escolas do Contexto Empresarial
        'No Contexto Empresarial a direção de turma é assumida pelo Orientador Educativo
        'e não pelo Diretor de Turma.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(MyApp.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a):"
        End If

        Dim JanelaDatas As New JEscolherDadosP014d
        With JanelaDatas
            ' The dialog dates are limited to one school year, from 1 September of
            ' AnoLectivoInteiro to 31 August of the next year. For example, 2023 gives 01-09-2023
            ' to 31-08-2024, since the + 1 is applied to the integer before the text is joined.
            .Data_Minima = CDateMinha("01-09-" & h.AnoLectivoProfissional.AnoLectivoInteiro)
            .Data_Maxima = CDateMinha("31-08-" & h.AnoLectivoProfissional.AnoLectivoInteiro + 1)
            .PodeImprimir = AddressOf ImprimeMapa014d
            Dim ExecutaFecho As Boolean = False
            ' ExecutaFecho is True only when the active period is the third. Schools using
            ' semesters read it from the first class's active evaluation moment, and only if that
            ' class has a config. FirstOrDefault yields 0 when _Turmas is empty.
            If EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(h.AnoLectivoProfissional.AnoLectivoInteiro) Then
                Dim TurmaMomentoHelper = New MomentosDeAvaliacaoHelper(_Turmas.FirstOrDefault, AppItem.Prof)
                If TurmaMomentoHelper.HasConfig Then ExecutaFecho = TurmaMomentoHelper.GetMomentoAtivo.PeriodoClassico = 3
            Else
                ExecutaFecho = h.AnoLectivoProfissional.AnoLectivoPeriodoActivo = 3
            End If
            .PopulateForm(False, ExecutaFecho)
            .ShowDialog()
        End With
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False, then asks only for the single class
    ''' and the class list.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Dados As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _value In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim _Value1 As ReportDataNeeded = _value
                Dados(_Value1) = False
            Next
            Dados(ReportDataNeeded.Turma) = True
            Dados(ReportDataNeeded.Turmas) = True
            Return Dados
        End Get
    End Property

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Prof}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Parameterless entry used by the print action set in the constructor. It always requests
    ''' sending.
    ''' </summary>
    Public Shadows Sub Print()
        Print(True)
    End Sub

#Region "Intermédio"
    ''' <summary>
    ''' Options and cached settings for one run. Print resets them, ImprimeMapa014d fills the dialog
    ''' choices, and GeraRelatorio and its helpers read them from the worker task.
    ''' </summary>
    Dim _DataInicio As Date = Nothing
    Dim _DataFim As Date = Nothing
    Dim _TodosAlunos As Boolean = False
    ''' <summary>
    ''' Subject keys in the form Pk#abbreviation#component, sorted by Ordem. GetListaDisciplinas
    ''' rebuilds this list for each class.
    ''' </summary>
    Dim _ListaDisciplinas As New List(Of String)
    ''' <summary>
    ''' One "#"-separated entry per grade column. Field 1 is the subject, field 3 the module and
    ''' field 4 the grade. "0##0##" marks an empty padding column.
    ''' </summary>
    Dim _ListaNotas As New List(Of String)
    Dim _Turmas As New List(Of Integer)
    ''' <summary>
    ''' IDs of the nonzero curricular-year classes of the current course, in year order. The print
    ''' service uses them to load grades.
    ''' </summary>
    Dim _ListaTFinal As New List(Of Integer)
    Dim _LFaltas As New List(Of Integer)
    Dim _JuntarFDcomFJ As Boolean = False
    Dim _JuntarFIcomFD As Boolean = False
    Dim _ConfigOrdemNAturalModulos As Boolean = False
    Dim _IDDaEscola As Integer = 0
    Dim _OrdemPautaAlfabetica As Boolean = False
    Dim _NumPautaTurmaProcesso As Boolean = False
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _EscolaConcelhoFreguesiaImprimir As String = ""
    Dim _EscolaNomeCargoOrgaoGestao As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _ImpEmWord As Boolean = False
    Dim _MostraAverbamento As Boolean = False
    Dim _SoNotasNoIntervalo As Boolean = False
    Dim _TituloDT As String = "O(A) Diretor(a) de Turma:"
    Dim _AnoCurricualar123 As Boolean = False
    Dim _SemRegistoFaltas As Boolean = False
    Dim _IncluirFCT As Boolean = False

    ''' <summary>
    ''' Runs when the dialog confirms. It only copies the choices into fields and picks the download
    ''' type and extension, then hands the work to GeraRelatorio in the background.
    ''' </summary>
    Private Sub ImprimeMapa014d(DataInicio As Date, DataFim As Date, JuntarFDcomFJ As Boolean, JuntarFIcomFD As Boolean, EmWord As Boolean, MostraAverbamento As Boolean, SoNotasIntervalo As Boolean,
                                SemRegistoFaltas As Boolean, IncluirFCT As Boolean, EscondeNomeAluno As Boolean)
        Cursor = Cursors.WaitCursor
        Dim h = SessionHelper.GetFromSession

        _DataInicio = DataInicio
        _DataFim = DataFim
        _JuntarFDcomFJ = JuntarFDcomFJ
        _JuntarFIcomFD = JuntarFIcomFD
        _ImpEmWord = EmWord
        _MostraAverbamento = MostraAverbamento
        _SoNotasNoIntervalo = SoNotasIntervalo
        _SemRegistoFaltas = SemRegistoFaltas
        _IncluirFCT = IncluirFCT
        _EscondeNomeAluno = EscondeNomeAluno

        If EmWord Then
            _tipo = InovarMais.Core.Shared.DownloadContentType.ContentOpenOfficeWord
            _extensao = ".docx" 'Mudanca para Office 2007 com extensao docx
        Else
            _tipo = InovarMais.Core.Shared.DownloadContentType.ContentAdobeReaderPDF
            _extensao = ".pdf"
        End If
        Cursor = Cursors.Default
        StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostraResultado, 300, String.Empty, Nothing)
    End Sub

    ''' <summary>
    ''' Each subject is keyed as Pk#abbreviation#component. A key already listed by an earlier year
    ''' is skipped, and the final list is sorted by Ordem. OrderBy is stable, so subjects with equal
    ''' Ordem keep year order: year 1 first, then year 2, then year 3.
    ''' </summary>
    Private Sub GetListaDisciplinas(IDTurma1Ano As Integer, IDTurma2Ano As Integer, IDTurma3Ano As Integer)
        Dim ListaDisciplinas As New List(Of Tuple(Of String, Integer))
        If IDTurma1Ano <> 0 Then
            _ListaTFinal.Add(IDTurma1Ano)
            For Each Disc In ServicoTurma.DaListaDisciplinasTurma(IDTurma1Ano, 1, False)
                ' With _IncluirFCT set, every subject is listed. Otherwise the subject whose Pk is
                ' 323 is left out.
                If _IncluirFCT Then
                    ListaDisciplinas.Add(Tuple.Create(Of String, Integer)(Disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disc.NomeAbreviado) & "#" & Disc.ID_ComponenteFormacao, Disc.Ordem))
                ElseIf Disc.Pk_Disciplina <> 323 Then
                    'Para não mostrar a disciplina de FCT neste anexo.
                    ListaDisciplinas.Add(Tuple.Create(Of String, Integer)(Disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disc.NomeAbreviado) & "#" & Disc.ID_ComponenteFormacao, Disc.Ordem))
                End If
            Next
        End If

        If IDTurma2Ano <> 0 Then
            _ListaTFinal.Add(IDTurma2Ano)
            For Each Disc In ServicoTurma.DaListaDisciplinasTurma(IDTurma2Ano, 1, False)
                Dim IdeCodDisc = Disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disc.NomeAbreviado) & "#" & Disc.ID_ComponenteFormacao
                If _IncluirFCT Then
                    ' A subject from a later year is skipped when its key text equals a
                    ' key already listed. So a subject shared by several years appears once, with
                    ' the Ordem of the first year that has it.
                    If ListaDisciplinas.Where(Function(x) x.Item1 = IdeCodDisc).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Of String, Integer)(IdeCodDisc, Disc.Ordem))
                    End If
                ElseIf Disc.Pk_Disciplina <> 323 Then
                    If ListaDisciplinas.Where(Function(x) x.Item1 = IdeCodDisc).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Of String, Integer)(IdeCodDisc, Disc.Ordem))
                    End If
                End If
            Next
        End If

        If IDTurma3Ano <> 0 Then
            _ListaTFinal.Add(IDTurma3Ano)
            For Each Disc In ServicoTurma.DaListaDisciplinasTurma(IDTurma3Ano, 1, False)
                Dim IdeCodDisc = Disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disc.NomeAbreviado) & "#" & Disc.ID_ComponenteFormacao
                If _IncluirFCT Then
                    If ListaDisciplinas.Where(Function(x) x.Item1 = IdeCodDisc).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Of String, Integer)(IdeCodDisc, Disc.Ordem))
                    End If
                ElseIf Disc.Pk_Disciplina <> 323 Then
                    If ListaDisciplinas.Where(Function(x) x.Item1 = IdeCodDisc).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Of String, Integer)(IdeCodDisc, Disc.Ordem))
                    End If

                End If
            Next
        End If
        ' _ListaDisciplinas is appended to, not replaced, so the caller must clear it first, as
        ' GeraRelatorio does for each class.
        For Each disc In ListaDisciplinas.OrderBy(Function(x) x.Item2)
            _ListaDisciplinas.Add(disc.Item1)
        Next
    End Sub


    Private _extensao As Object = ""
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _EscondeNomeAluno As Boolean = False

    ''' <summary>
    ''' Errors are not thrown to the UI. Any exception is stored as text in _ErroBarraProgresso, and
    ''' MostraResultado then shows it instead of publishing. Pages already added through AddPage
    ''' stay in the report either way.
    ''' </summary>
    Private Sub GeraRelatorio()
        _ErroBarraProgresso = ""
        Dim serT As New TurmaWebService
        Dim TemDados As Boolean = False
        Try
            For Each Turma In _Turmas
                ' The shared lists are cleared for each class, because GetListaDisciplinas and the
                ' padding steps append to them.
                _ListaTFinal.Clear()
                _ListaDisciplinas.Clear()
                _ListaNotas.Clear()
                ' Indexes 0 to 2 are the course's classes for years 1 to 3. A class is set to 0
                ' when CheckTurmaPertenceAsDatas rejects it for the range, and 0 means that year
                ' is skipped.
                Dim _3turmas = ServicoTurma.DaLista3TurmasCurso(Turma, _IDDaEscola)
                Dim IDTurma1Ano = _3turmas(0)
                Dim IDTurma2Ano = _3turmas(1)
                Dim IDTurma3Ano = _3turmas(2)
                If Not serT.CheckTurmaPertenceAsDatas(IDTurma1Ano, _DataInicio, _DataFim) Then
                    IDTurma1Ano = 0
                End If
                If Not serT.CheckTurmaPertenceAsDatas(IDTurma2Ano, _DataInicio, _DataFim) Then
                    IDTurma2Ano = 0
                End If
                If Not serT.CheckTurmaPertenceAsDatas(IDTurma3Ano, _DataInicio, _DataFim) Then
                    IDTurma3Ano = 0
                End If
                'Ter atenção que esta listagem de disciplinas será igual para todas as turmas do mesmo curso.
                If IDTurma1Ano = 0 And IDTurma2Ano = 0 And IDTurma3Ano = 0 Then
                    Cursor = Cursors.Default
                    Continue For
                End If
                ' TemDados is set as soon as any year is in range, even if the table later comes
                ' back empty. In that case no page is added and no "no data" message is shown.
                TemDados = True
                GetListaDisciplinas(IDTurma1Ano, IDTurma2Ano, IDTurma3Ano)

                Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(Turma)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(Turma)

                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(Turma, _AnoCurricualar123)

                ' The returned list replaces _ListaNotas, which is also passed in. It must be
                ' built before the table, because both service calls take the same subject and
                ' class lists.
                _ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas_014d(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, True, _ConfigOrdemNAturalModulos, _IncluirFCT)
                If _SemRegistoFaltas Then
                    'Se existiu registo de faltas remove as FJ ou FI para a forma não ter marcação de faltas.
                    _ListaNotas.RemoveAll(Function(x) x.Contains("#FJ#") OrElse x.Contains("#FI#"))
                End If
                Dim DT = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica_014d(_ListaDisciplinas, _ListaNotas, _ListaTFinal,
                                                                               _DataInicio, _DataFim,
                                                                               _ConfigOrdemNAturalModulos, _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _JuntarFDcomFJ, _JuntarFIcomFD,
                                                                               _MostraAverbamento, _SoNotasNoIntervalo, _EscondeNomeAluno)
                ' An empty table skips this class without an error. Pages added for other
                ' classes are still published.
                If DT.Rows.Count = 0 Then Continue For

                ' When the endorsement column is shown, Campo1 is moved out of DT into this
                ' NumProcesso-keyed table. It is therefore not counted as a subject column, and
                ' TrataAverbamento puts it back on each page.
                Dim DTAverbamento = New DataTable
                DTAverbamento.Columns.Add("NumProcesso", GetType(Integer))
                DTAverbamento.Columns.Add("Campo1", GetType(String))
                DTAverbamento.AcceptChanges()
                If _MostraAverbamento Then
                    For Each LinhaDT As DataRow In DT.Rows
                        DTAverbamento.Rows.Add(LinhaDT("NumProcesso"), LinhaDT("Campo1"))
                    Next
                    DTAverbamento.AcceptChanges()
                    DT.Columns.Remove("Campo1")
                    DT.AcceptChanges()
                End If
                ' Column limits per page. Showing the endorsement column lowers each limit by 2 to
                ' make room for Campo1.
                Dim NumDisciplinasPorLinha As Integer = 46
                Dim NumDisciplinasPorLinhaFinal = 48
                Dim NumDisciplinasPorLinhaFinal1 = 49
                Dim NumDisciplinasPorLinhaFinal2 = 45
                If _MostraAverbamento Then
                    NumDisciplinasPorLinha = 44
                    NumDisciplinasPorLinhaFinal = 46
                    NumDisciplinasPorLinhaFinal1 = 47
                    NumDisciplinasPorLinhaFinal2 = 43
                End If
                ' Subject columns are Campo3 onward, so the first two columns are excluded from
                ' the count.
                Dim NumDisciplinas = DT.Columns.Count - 2
                Dim UltimaCampoComDados = 0
                ' A table that fits on one page is padded with "--" columns up to the final limit,
                ' with one "0##0##" grade entry per added column. For example, 40 subjects without
                ' endorsement add Campo43 to Campo48, which is 6 columns and 6 placeholders.
                If NumDisciplinas <= NumDisciplinasPorLinha Then
                    For Col = NumDisciplinas + 3 To NumDisciplinasPorLinhaFinal
                        DT.Columns.Add("Campo" & Col, GetType(String))
                        DT.AcceptChanges()
                        For Each linha As DataRow In DT.Rows
                            linha("Campo" & Col) = "--"
                            linha.AcceptChanges()
                        Next
                        _ListaNotas.Add("0##0##")
                    Next
                    UltimaCampoComDados = NumDisciplinasPorLinhaFinal
                    If _MostraAverbamento Then
                        TrataAverbamento(DT, DTAverbamento)
                    End If
                    ImprimePautaAvaliacaoPeriodica(DT, _ListaNotas, Turma, NomeTurma, _DataInicio.ToShortDateString(), _DataFim.ToShortDateString, AnoInicioFimCurso, NomeCurso)
                Else
                    ' Wide tables are split into at most six pages, based on the start columns in
                    ' P_CorrigeComeco. For example, 100 subjects without endorsement give
                    ' Ceiling(100/46) = 3 pages, starting at Campo3, Campo49 and Campo95.
                    Dim NumPagCurso = CInteger(Math.Ceiling(NumDisciplinas / NumDisciplinasPorLinha))
                    Dim P_CorrigeComeco As New Dictionary(Of Integer, Integer)
                    P_CorrigeComeco.Add(1, 3)
                    P_CorrigeComeco.Add(2, If(_MostraAverbamento, 47, 49))
                    P_CorrigeComeco.Add(3, If(_MostraAverbamento, 91, 95))
                    P_CorrigeComeco.Add(4, If(_MostraAverbamento, 135, 141))
                    P_CorrigeComeco.Add(5, If(_MostraAverbamento, 179, 187))
                    P_CorrigeComeco.Add(6, If(_MostraAverbamento, 223, 233))
                    For Each Pagina In P_CorrigeComeco.Keys
                        If Pagina <= NumPagCurso Then
                            Dim DT1 = DT.Copy
                            Dim NovaListaNotas As New List(Of String)
                            For Col = 3 To NumDisciplinas + 2
                                ' A page keeps the columns from its start column up to start plus
                                ' NumDisciplinasPorLinha, inclusive. For example, page 2 without
                                ' endorsement keeps Campo49 to Campo95, and later columns are cut
                                ' off by the subject count.
                                If Col < P_CorrigeComeco(Pagina) Or Col > P_CorrigeComeco(Pagina) + NumDisciplinasPorLinha Then
                                    DT1.Columns.Remove("Campo" & Col)
                                End If
                            Next
                            DT1.AcceptChanges()
                            'renomear colunas para 1 a 49
                            If UltimaCampoComDados <> 1 Then
                                ' Renames the kept columns from Campo3 upward, so every page's
                                ' template sees the same column names whatever slice it holds.
                                For col = 2 To DT1.Columns.Count - 1
                                    DT1.Columns(col).ColumnName = "Campo" & (col + 1)
                                Next
                                DT1.AcceptChanges()
                            End If
                            'inserir nota/faltas vazias nas restantes colunas sem dado
                            For Col = DT1.Columns.Count + 1 To NumDisciplinasPorLinhaFinal
                                DT1.Columns.Add("Campo" & Col, GetType(String))
                                DT1.AcceptChanges()
                                For Each linha As DataRow In DT1.Rows
                                    linha("Campo" & Col) = "--"
                                    linha.AcceptChanges()
                                Next
                            Next
                            ' Moves 46 entries (0 to NumDisciplinasPorLinhaFinal2 inclusive) from
                            ' the front of _ListaNotas into this page's list. When the list runs
                            ' out, RemoveAt or the index throws, and the catch adds "0##0##"
                            ' instead.
                            For Vez = 0 To NumDisciplinasPorLinhaFinal2
                                Try
                                    NovaListaNotas.Add(_ListaNotas(0))
                                    _ListaNotas.RemoveAt(0)
                                Catch ex As Exception
                                    NovaListaNotas.Add("0##0##")
                                End Try
                            Next
                            If _MostraAverbamento Then
                                TrataAverbamento(DT1, DTAverbamento)
                            End If
                            ImprimePautaAvaliacaoPeriodica(DT1, NovaListaNotas, Turma, NomeTurma, _DataInicio.ToShortDateString(), _DataFim.ToShortDateString, AnoInicioFimCurso, NomeCurso)
                        End If
                    Next
                End If
            Next
            ' The message is set only when no class of any selected course had a year inside the
            ' range.
            If Not TemDados Then
                _ErroBarraProgresso = "Não existem dados para este intervalo de datas."
            End If
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on every path.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Publishes only when no error text was set. All pages added during GeraRelatorio go into a
    ''' single file, using the type and extension chosen in ImprimeMapa014d.
    ''' </summary>
    Private Sub MostraResultado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Return
        End If
        Cursor = Cursors.WaitCursor
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Footer titles, names and hide flags for one class, filled by GetFooterDataPautaFrequencia.
    ''' </summary>
    Private Class FooterDataPautaFrequencia
        Public Property TituloSecretario As String
        Public Property Secretario As String
        Public Property TituloDocente As String
        Public Property DT As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
        Public Property EscondeData As Boolean
        Public Property EscondeDiretor As Boolean
        Public Property EscondeDT As Boolean
        Public Property EscondeSecretario As Boolean
    End Class

    ''' <summary>
    ''' Builds one report page from a page-sized table and the grade entries that match its columns.
    ''' DT and ListaNotas must line up: entry i describes column Campo(i+3).
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodica(DT As DataTable, ListaNotas As List(Of String), IDTurma As Integer,
                                               NomeTurma As String, DataInicio As String, DataFim As String,
                                               AnoInicioFim As String, NomeCurso As String)

        Dim U As New InovarServices.GLOBAL_.UtilService
        Dim _footerDataPautaFrequencia As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(IDTurma)


        Dim A_Construtor As New Relatorios.Profissional.P14.Construtor
        With A_Construtor
            .NomeEscola = _EscolaNomeEscolaImpressao
            .NomeCurso = NomeCurso
            .AnoInicioFim = AnoInicioFim
            .NomeTurma = NomeTurma
            .AnoLetivo = _AnoLectivoTexto
            .Periodo = "De " & DataInicio & " até " & DataFim
            .LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir
            .CargoDireccao = _footerDataPautaFrequencia.OrgaoGestao
            .NomeDireccao = _footerDataPautaFrequencia.NomeOrgaoGestao
            .TituloDT = _footerDataPautaFrequencia.TituloDocente
            .NomeDT = _footerDataPautaFrequencia.DT
            .TituloSecretario = _footerDataPautaFrequencia.TituloSecretario
            .NomeSecretario = _footerDataPautaFrequencia.Secretario
            .TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", "")
            .NomeMod = "Mod. P014d"
            .EscondeSecretario = _footerDataPautaFrequencia.EscondeSecretario
            .EscondeDT = _footerDataPautaFrequencia.EscondeDT
            .EscondeDiretor = _footerDataPautaFrequencia.EscondeDiretor

            'comum a relatórios
            .Legenda = ReportingHelper.GetLegenda_P014()
        End With

        Dim _DictionaryCabecalho As New Dictionary(Of String, Object)
        ' Header keys are numbered from 3 to match the Campo columns. For example, entry 0 fills
        ' Disciplina3, Modulo3 and Nota3. ComFaltaNota is True when the entry holds a #Flts#, #FJ#
        ' or #FI# marker. A "0##0##" placeholder splits into empty fields, so padded columns get
        ' blank headers.
        For i = 0 To ListaNotas.Count - 1
            Dim NomeCod = Split(ListaNotas(i), "#")
            _DictionaryCabecalho.Add("Disciplina" & i + 3, NomeCod(1))
            _DictionaryCabecalho.Add("Modulo" & i + 3, NomeCod(3))
            _DictionaryCabecalho.Add("Nota" & i + 3, NomeCod(4))
            _DictionaryCabecalho.Add("ComFaltaNota" & i + 3, ListaNotas(i).Contains("#Flts#") OrElse ListaNotas(i).Contains("#FJ#") OrElse ListaNotas(i).Contains("#FI#"))
        Next
        Dim _myHeader As New Relatorios.Profissional.P14.Cabecalho
        U.SetValuesOfDictionaryTo(_DictionaryCabecalho, _myHeader)
        Dim W = _tipo = InovarMais.Core.Shared.DownloadContentType.ContentMicrosoftWord
        Dim R = If(_MostraAverbamento, Relatorios.Profissional.P14.TipoRelatorio.Averbamento, Relatorios.Profissional.P14.TipoRelatorio.SemAverbamento)
        Dim Rel1 = New Relatorios.Profissional.P14(A_Construtor, R, W)
        Rel1.SetToReport(DT, _myHeader)
        AddPage(Rel1, _tipo, False)
    End Sub

    ''' <summary>
    ''' With class 0 it returns a footer with empty fields and all hide flags False. Otherwise,
    ''' titles set in the class print config take precedence over the defaults, and names are
    ''' shortened by ReduzNomeEColocaPriLetraMaiuscula.
    ''' </summary>
    Private Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia
        Dim R1 = New FooterDataPautaFrequencia
        If pkTurma = 0 Then Return R1

        Dim Ser As New InovarServices.EnsinoBasico.TurmaService
        Dim U As New InovarServices.GLOBAL_.UtilService

        Dim config = CType(New DadosExtraTurmaProfissionalService, InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)
        Dim S1 = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)
        If S1 IsNot Nothing Then
            R1.DT = If(Not String.IsNullOrWhiteSpace(S1.diretorTurmaNome), U.ReduzNomeEColocaPriLetraMaiuscula(S1.diretorTurmaNome), "")
            R1.Secretario = If(Not String.IsNullOrWhiteSpace(S1.secretarioNome), U.ReduzNomeEColocaPriLetraMaiuscula(S1.secretarioNome), "")
        End If
        R1.TituloSecretario = If(Not String.IsNullOrWhiteSpace(config.Secretario), "O(A) " + config.Secretario, "O(A) Secretário(a)")
        ' The default title comes from _TituloDT with its trailing colon removed. For example,
        ' "O(A) Diretor(a) de Turma:" becomes "O(A) Diretor(a) de Turma".
        R1.TituloDocente = If(Not String.IsNullOrWhiteSpace(config.DT), config.DT, _TituloDT.TrimEnd(":"c))
        R1.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(config.Diretor), config.Diretor, "O(A) " + _MyApp.Escola.TipoOrgaoGestao)
        R1.NomeOrgaoGestao = U.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)
        R1.EscondeData = Not config.DataAtiva
        R1.EscondeDiretor = Not config.DiretorAtivo
        R1.EscondeDT = Not config.DTAtivo
        R1.EscondeSecretario = Not config.SecretarioAtivo

        Return R1
    End Function

    ''' <summary>
    ''' Adds Campo1 back to a page table. Each row takes the value from the first DTAverbamento row
    ''' with the same NumProcesso, which was copied there from the full table before paging.
    ''' </summary>
    Private Sub TrataAverbamento(DT As DataTable, DTAverbamento As DataTable)
        DT.Columns.Add("Campo1", GetType(String))
        For Each LinhaDT As DataRow In DT.Rows
            Dim Linhas = DTAverbamento.Select("NumProcesso = " & CInteger(LinhaDT("NumProcesso")) & "")
            If Not Linhas Is Nothing Then
                LinhaDT("Campo1") = Linhas(0)("Campo1")
                LinhaDT.AcceptChanges()
            End If
        Next
    End Sub

#End Region
End Class
