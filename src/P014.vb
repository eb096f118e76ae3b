' Builds the periodic assessment grade sheet for one or more classes and outputs it as PDF, Word
' or Excel. Print copies the selected classes and the school and session settings into fields,
' then opens an options dialog whose callback XPTO stores the user's choices and starts an async
' task. The task runs GeraMapa, which hands off to GeraMapaSemestres when the school uses
' semesters. Per class, each fetches disciplines, header entries and a data table, pads or splits
' the grade columns into fixed-width pages, and passes each page to
' ImprimePautaAvaliacaoPeriodica. When the task ends, MostrarPDFGerado either shows the stored
' message or publishes the accumulated pages.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DALDTOs
Imports Relatorios.Profissional
Imports InovarProfissionalDAL.DAL

''' <summary>
''' Report button for the sheet. All state lives in instance fields: Print and XPTO fill them on the
''' calling side, and GeraMapa reads them later from the task started by XPTO.
''' </summary>
Public Class P014
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed unchanged to PublishWithFileName; set by each Print(send) call, and the parameterless
    ''' Print uses True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Output of the last successful publish, exposed through the PDF property; stays Nothing when
    ''' MostrarPDFGerado shows a message instead.
    ''' </summary>
    Private _pdf() As Byte
    Private _MyApp As ApplicationHelper
    Private ServicoTurma As New TurmaService
    Private ServicoImpressoes As New ImpressoesService
    Private ServicoCurso As New CursoService
    ''' <summary>
    ''' Active period number (1, 2 or 3) read from the session; it selects the date range in
    ''' GeraMapa.
    ''' </summary>
    Private _AnoLectivoPeriodoActivo As Int32 = 0
    ''' <summary>
    ''' The six period start and end dates are overwritten per class inside GeraMapa's loop, so they
    ''' only hold the values of the class being processed.
    ''' </summary>
    Private _AnoLectivoInicio1Periodo As Date = Date.MinValue
    Private _AnoLectivoInicio2Periodo As Date = Date.MinValue
    Private _AnoLectivoInicio3Periodo As Date = Date.MinValue
    Private _AnoLectivoFim1Periodo As Date = Date.MinValue
    Private _AnoLectivoFim2Periodo As Date = Date.MinValue
    Private _AnoLectivoFim3Periodo As Date = Date.MinValue
    Private _AnoLetivoInteiro As Int32 = 0
    ''' <summary>
    ''' Distinct class keys to print, rebuilt on every Print call from the session's report
    ''' selection.
    ''' </summary>
    Private _Turmas As New List(Of Int32)
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _IDDaEscola As Int32 = 0
    Private _OrdemPautaAlfabetica As Boolean = 0
    Private _NumPautaTurmaProcesso As Boolean = 0
    Private _LogotiposRelatoriosDataTable As DataTable = New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _AnoLectivoPeriodoActivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = 0
    Private _EscolaConcelhoFreguesiaImprimir As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _ImpEmWord As Boolean = False
    Private _ImpEmExcel As Boolean = False
    Private _MostraAverbamento As Boolean = 0
    ''' <summary>
    ''' Footer title used when the class print configuration has no director-of-class title; Print
    ''' replaces it for schools whose NIF is in the business-context list.
    ''' </summary>
    Private _TituloDT As String = "O(A) Diretor(a) de Turma:"
    Private _AnoCurricular123 As Boolean = False
    Private _ModulosFinaisNaoAvaliados As Boolean = False
    Private _NotasNoPeriodo As Boolean = False
    Private _SemRegistoFaltas As Boolean = False
    Private _IncluirFCT As Boolean = False
    ''' <summary>
    ''' File extension and download type chosen together in XPTO, and used again by MostrarPDFGerado
    ''' when publishing.
    ''' </summary>
    Dim _extensao = ""
    Private _tipo As DownloadContentType
    ''' <summary>
    ''' Session captured when the instance is created; Print also reads a fresh session object into
    ''' a local for the school-year data.
    ''' </summary>
    Dim _session As SessionHelper = SessionHelper.GetFromSession()
    ''' <summary>
    ''' The semester start, end and description come from the dialog and are only used by
    ''' GeraMapaSemestres.
    ''' </summary>
    Private _DataInicioParaSemestres As Date = Date.MinValue
    Private _DataFimParaSemestres As Date = Date.MinValue
    Private _DescricaoMomentoSemestre As String = ""
    Private _EscondeNomeAluno As Boolean = False
    Private _ImprimirComLinhasAlternadas As Boolean = False
    ''' <summary>
    ''' Holds either an exception text or the no-data message. A non-empty value makes
    ''' MostrarPDFGerado show it instead of publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' NomeOriginalBotao must be set first because it is passed into the lookup that produces the
    ''' button caption.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P014"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação periódica"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point. Collects classes and settings, checks that period dates exist, then shows the
    ''' dialog; the report itself is built later through XPTO.
    ''' </summary>
    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Dim Myapp = ApplicationHelper.GetFromApplication()
        _MyApp = Myapp
        Dim S = SessionHelper.GetFromSession()
        ' When the multi-class selection is empty but a single class is selected, that class is
        ' added to the selection so the loop below sees it. Duplicates are skipped, so a class
        ' appears once in _Turmas.
        _Turmas = New List(Of Int32)
        If _session.Report.Turmas.Count = 0 AndAlso
            _session.Report.FK_Turma <> 0 Then
            _session.Report.Turmas.Add(_session.Report.FK_Turma, _session.Report.Nome_Turma)
        End If
        For Each Turma As KeyValuePair(Of Int32, String) In _session.Report.Turmas
            If _Turmas.Contains(Turma.Key) = False Then
                _Turmas.Add(Turma.Key)
            End If
        Next
        ' Stops with a warning before any field is loaded when period start and end dates are
        ' missing, since GeraMapa depends on them.
        If S.AnoLectivoProfissional.IsInicioTermoPeriodosDefinido = False Then
            MyMsg.W("Não foi definido o início/termo dos períodos da turma.", "Impressões")
            Exit Sub
        End If
        ' Snapshot of session and application settings into fields. Resetting
        ' _AnoLectivoPeriodoActivoTexto here also undoes the semester description that
        ' GeraMapaSemestres may have written on an earlier run.
        _AnoLectivoPeriodoActivo = S.AnoLectivoProfissional.AnoLectivoPeriodoActivo
        _AnoLetivoInteiro = S.AnoLectivoProfissional.AnoLectivoInteiro
        _ConfigOrdemNAturalModulos = Myapp.Config_profissional.ConfigOrdemNAturalModulos
        _IDDaEscola = Myapp.Escola.ID
        _OrdemPautaAlfabetica = Myapp.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = Myapp.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = Myapp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = Myapp.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = S.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = S.AnoLectivoProfissional.AnoLectivoPeriodoActivoTexto
        _LicenciadoNosRelatorios = Myapp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = Myapp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = Myapp.Config_profissional.MostraLicencaNosRelatorios
        _EscolaConcelhoFreguesiaImprimir = Myapp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _EscolaNomeCargoOrgaoGestao = Myapp.Escola.TipoOrgaoGestao
        _AnoCurricular123 = Myapp.Config_profissional.AnoCurricular123
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(Myapp.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a):"
        End If
        ' The dialog's first argument is True only when the active period is 3, and the first
        ' selected class is passed to it; _Turmas is expected to be non-empty here.
        Dim MapaImpressao As New JEscolherTipoFaltas

        MapaImpressao.PopulateForm(S.AnoLectivoProfissional.AnoLectivoPeriodoActivo = 3, True, True, True, "Incluir notas de FCT (só UFCD)", Vars.SingularCases.EscolaUsaSemestres(_AnoLetivoInteiro), _Turmas.First(), False)

        ' XPTO is called by the dialog when the user confirms, so nothing is generated if the
        ' dialog is closed without printing.
        MapaImpressao.PodeImprimir = AddressOf XPTO
        MapaImpressao.ShowDialog()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is first set to False so the dictionary holds a key for each
    ''' one; only Turma and Turmas are then marked as required.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim rtn As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each it As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                rtn(it) = False
            Next
            rtn(ReportDataNeeded.Turma) = True
            rtn(ReportDataNeeded.Turmas) = True
            Return rtn
        End Get
    End Property

    ''' <summary>
    ''' Limited to professional courses.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() _
        Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Parameterless overload; always publishes with send set to True.
    ''' </summary>
    Public Overloads Sub Print()
        Print(True)
    End Sub

    ''' <summary>
    ''' Dialog callback. Stores every option in fields for the async task, chooses the output type,
    ''' then starts generation with LFaltas as the task argument and MostrarPDFGerado as the
    ''' completion step.
    ''' </summary>
    Private Sub XPTO(ByVal LFaltas As List(Of Int32),
                     ByVal EmWord As Boolean,
                     ByVal EmExcel As Boolean,
                     ByVal MostraAverbamento As Boolean,
                     ByVal MostraFCT As Boolean,
                     ByVal ModulosFinaisNaoAvaliados As Boolean,
                     ByVal NotasNoPeriodo As Boolean,
                     ByVal SemRegistoFaltas As Boolean,
                     ByVal DataInicioParaSemestres As Date,
                     ByVal DataFimParaSemestres As Date,
                     ByVal DescricaoMomento As String,
                     ByVal EscondeNomeAluno As Boolean,
                     ByVal imprimirComLinhasAlternadas As Boolean)
        _ImpEmWord = EmWord
        _ImpEmExcel = EmExcel
        _MostraAverbamento = MostraAverbamento
        _ModulosFinaisNaoAvaliados = ModulosFinaisNaoAvaliados
        _NotasNoPeriodo = NotasNoPeriodo
        _SemRegistoFaltas = SemRegistoFaltas
        _IncluirFCT = MostraFCT
        _DataInicioParaSemestres = DataInicioParaSemestres
        _DataFimParaSemestres = DataFimParaSemestres
        _DescricaoMomentoSemestre = DescricaoMomento
        _EscondeNomeAluno = EscondeNomeAluno
        _ImprimirComLinhasAlternadas = imprimirComLinhasAlternadas

        ' Word takes precedence over Excel when both are set. The Excel choice uses
        ' DownloadContentType.CSV with an .xlsx extension, and that CSV type is what later turns
        ' on alternating row shading in ImprimePautaAvaliacaoPeriodica.
        If EmWord Then
            _tipo = DownloadContentType.Word
            _extensao = ".docx"
        ElseIf EmExcel Then
            _tipo = DownloadContentType.CSV
            _extensao = ".xlsx"
        Else
            _tipo = DownloadContentType.PDF
            _extensao = ".pdf"
        End If
        StartAsyncTask(AddressOf GeraMapa,
                        LFaltas,
                        AddressOf MostrarPDFGerado,
                        300,
                        "",
                        Nothing)
    End Sub

    ''' <summary>
    ''' Builds the report pages for every selected class using term periods. An error in one class
    ''' is recorded and the loop moves on to the next class, but any recorded error stops the final
    ''' publish.
    ''' </summary>
    Private Sub GeraMapa(ByVal _LFaltas As Object)
        ' Schools on semesters use the dialog's dates rather than term periods, so the whole run
        ' is delegated.
        If [Vars].SingularCases.EscolaUsaSemestres(_AnoLetivoInteiro) Then
            GeraMapaSemestres(_LFaltas)
            Exit Sub
        End If

        _ErroBarraProgresso = ""
        Dim TurmaComDados As Boolean = False
        For Each Turma As Int32 In _Turmas
            ' Period dates are configured per class, so they are reloaded for each class before
            ' the range is computed.
            _AnoLectivoInicio1Periodo = _session.ConfigTurmaProfissional.Inicio1P(Turma)
            _AnoLectivoInicio2Periodo = _session.ConfigTurmaProfissional.Inicio2P(Turma)
            _AnoLectivoInicio3Periodo = _session.ConfigTurmaProfissional.Inicio3P(Turma)
            _AnoLectivoFim1Periodo = _session.ConfigTurmaProfissional.Fim1P(Turma)
            _AnoLectivoFim2Periodo = _session.ConfigTurmaProfissional.Fim2P(Turma)
            _AnoLectivoFim3Periodo = _session.ConfigTurmaProfissional.Fim3P(Turma)

            ' The same absence-type list from the dialog is used for every class.
            Dim _LFaltasPorTurma As List(Of Int32) = CType(_LFaltas, List(Of Int32))
            Try
                Dim DT As New DataTable

                Dim InicioFimAno As String
                Dim DataInicio, DataFim As Date
                Me.Cursor = Cursors.WaitCursor
                InicioFimAno = ServicoTurma.DaAnoInicioFimCurso(Turma)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(Turma)
                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(Turma, _AnoCurricular123)
                Dim ListaTurmaDisciplinas As New List(Of String)
                Dim ListaNotas As New List(Of String)
                ' The range always starts at the first period and is cumulative up to the active
                ' one. Period 1 ends the day before period 2 starts, period 2 ends the day before
                ' period 3 starts, and period 3 runs to month 8, day 31 of the year after
                ' _AnoLetivoInteiro.
                Select Case _AnoLectivoPeriodoActivo
                    Case 1

                        DataInicio = _AnoLectivoInicio1Periodo
                        DataFim = _AnoLectivoInicio2Periodo.AddDays(-1)
                    Case 2

                        DataInicio = _AnoLectivoInicio1Periodo
                        DataFim = _AnoLectivoInicio3Periodo.AddDays(-1)
                    Case 3

                        DataInicio = _AnoLectivoInicio1Periodo
                        DataFim = New Date(_AnoLetivoInteiro + 1, 8, 31).Date
                End Select
                ' With NotasNoPeriodo only the start moves to the active period's own start, so
                ' the range covers that period alone; the end stays as computed above.
                If _NotasNoPeriodo Then
                    Select Case _AnoLectivoPeriodoActivo
                        Case 1

                            DataInicio = _AnoLectivoInicio1Periodo
                        Case 2

                            DataInicio = _AnoLectivoInicio2Periodo
                        Case 3

                            DataInicio = _AnoLectivoInicio3Periodo
                    End Select
                End If
                Dim t As New Turma(Turma)
                ' Each discipline is encoded as "id#abbreviation#component". Discipline 323 is
                ' left out unless _IncluirFCT is set.
                For Each DistTurma In ServicoTurma.DaListaDisciplinasTurma(t.Pk_Turma, 1, False)
                    If _IncluirFCT Then
                        ListaTurmaDisciplinas.Add(
                            DistTurma.Pk_Disciplina & "#" &
                            ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DistTurma.NomeAbreviado) & "#" &
                            DistTurma.ID_ComponenteFormacao)
                    Else
                        If DistTurma.Pk_Disciplina <> 323 Then
                            ListaTurmaDisciplinas.Add(
                                DistTurma.Pk_Disciplina & "#" &
                                ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DistTurma.NomeAbreviado) & "#" &
                                DistTurma.ID_ComponenteFormacao)
                        End If
                    End If

                Next
                ' Returns one "#"-separated header entry per grade column;
                ' ImprimePautaAvaliacaoPeriodica reads fields 1, 3 and 4 of each entry as
                ' discipline, module and grade.
                ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas(ListaTurmaDisciplinas, ListaNotas,
                                                                                         t.Pk_Turma, DataInicio, DataFim,
                                                                                         True, _ConfigOrdemNAturalModulos,
                                                                                         True,
                                                                                         _ModulosFinaisNaoAvaliados,
                                                                                         _IncluirFCT, True)

                ' Removing the absence columns from the header list before building the table lets
                ' the table call see the same reduced list.
                If _SemRegistoFaltas Then
                    ListaNotas.RemoveAll(Function(x) x.Contains("#Flts#"))
                End If
                DT = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica(ListaTurmaDisciplinas, ListaNotas, t.Pk_Turma,
                                                                       DataInicio, DataFim, _ConfigOrdemNAturalModulos,
                                                                       _IDDaEscola, _OrdemPautaAlfabetica,
                                                                       _NumPautaTurmaProcesso, True, _LFaltasPorTurma,
                                                                       _MostraAverbamento, _ModulosFinaisNaoAvaliados,
                                                                       _EscondeNomeAluno)
                ' A class without rows adds no page and does not count towards TurmaComDados.
                If DT.Rows.Count = 0 Then
                    Continue For
                End If
                TurmaComDados = True

                ' Side table keyed by NumProcesso that keeps each student's Campo1 text while that
                ' column is out of the main table.
                Dim DTAverbamento As New DataTable
                DTAverbamento.Columns.Add("NumProcesso", GetType(Int32))
                DTAverbamento.Columns.Add("Campo1", GetType(String))
                DTAverbamento.AcceptChanges()


                ' Campo1 is removed so the column count below only covers grade columns;
                ' TrataAverbamento adds it back to each page table before printing.
                If _MostraAverbamento Then
                    For Each R As DataRow In DT.Rows
                        DTAverbamento.Rows.Add(R("NumProcesso"), R("Campo1"))
                    Next
                    DTAverbamento.AcceptChanges()
                    DT.Columns.Remove("Campo1")
                    DT.AcceptChanges()
                End If


                ' Page width settings: NMods is the number of grade columns per page, NMods2 is
                ' the last column number on a full page (the two leading columns plus NMods),
                ' NMods3 is the first column number past a full page, and NMods4 is NMods minus
                ' one so the loop from 0 takes NMods header entries. Each drops by 2 when the
                ' averbamento column is shown.
                Dim NMods As Int32 = 46
                Dim NMods2 As Int32 = 48
                Dim NMods3 As Int32 = 49
                Dim NMods4 As Int32 = 45
                If _MostraAverbamento Then
                    NMods = 44
                    NMods2 = 46
                    NMods3 = 47
                    NMods4 = 43
                End If

                ' Grade columns only; the first two columns repeat on every page.
                Dim NColumns As Int32 = DT.Columns.Count - 2
                Dim a As Int32 = 0
                ' Single page: grade columns are named Campo3 to Campo(NColumns+2), so padding
                ' starts at NColumns+3. For example, with NMods 46 and 40 grade columns, Campo43
                ' to Campo48 are added, filled with "--", and six "0##0##" header placeholders are
                ' appended.
                If NColumns <= NMods Then
                    For a = NColumns + 3 To NMods2
                        DT.Columns.Add("Campo" & a, GetType(String))
                        DT.AcceptChanges()
                        For Each R As DataRow In DT.Rows
                            R("Campo" & a) = "--"
                            R.AcceptChanges()
                        Next
                        ListaNotas.Add("0##0##")
                    Next
                    If _MostraAverbamento Then
                        TrataAverbamento(DT, DTAverbamento)
                    End If

                    ImprimePautaAvaliacaoPeriodica(DT, ListaNotas, t.Pk_Turma, NomeTurma, InicioFimAno, NomeCurso)
                Else
                    ' Split across pages. Example: 60 grade columns and NMods 46 gives 2 pages.
                    ' Page 1 drops Campo49..Campo62 and keeps 48 columns, so ExtraDR = 48 and
                    ' Nmods5 = 95. Page 2 drops Campo3..Campo48 and keeps 2 + 14 columns. Those
                    ' are renamed Campo3..Campo16, and Campo17..Campo48 are padded.
                    Dim NFiles As Int32 = Utils.CInteger(Math.Ceiling(NColumns / NMods))
                    Dim Nmods5 As Int32 = NMods3
                    Dim ExtraDR As Integer = 0
                    a = 1
                    ' A 100-column example with NMods 46 gives 3 pages. Page 1 keeps Campo3 to
                    ' Campo48, page 2 keeps Campo49 to Campo94, and page 3 keeps Campo95 to
                    ' Campo102 and is padded. Each page starts from a full copy of DT.
                    For n As Integer = 1 To NFiles
                        Dim NewDT As DataTable = DT.Copy
                        Dim ListaNotaParte As New List(Of String)
                        ' From page 2 on, every column already printed, Campo3 to ExtraDR, is
                        ' removed.
                        If a <> 1 Then
                            For i As Integer = 3 To ExtraDR
                                NewDT.Columns.Remove("Campo" & i)
                            Next
                            NewDT.AcceptChanges()
                        End If
                        ' Removes everything from Nmods5 to the last grade column; on the last
                        ' page the range is empty.
                        For b As Integer = Nmods5 To NColumns + 2
                            NewDT.Columns.Remove("Campo" & b)
                        Next
                        NewDT.AcceptChanges()
                        ' The two leading columns appear on every page, so only grade columns are counted.
                        ExtraDR = Nmods5 - 1
                        ' Nmods5 moves past the columns just kept so the next page starts right
                        ' after them.
                        Nmods5 += NewDT.Columns.Count - 2
                        ' Kept columns are renamed so that every page's grade columns start at
                        ' Campo3, which the report and the header numbering expect.
                        If a <> 1 Then
                            For i As Integer = 2 To NewDT.Columns.Count - 1
                                NewDT.Columns(i).ColumnName = "Campo" & (i + 1)
                            Next
                            NewDT.AcceptChanges()
                        End If

                        ' Pads the page up to NMods2 columns with "--" so every page has the same
                        ' layout.
                        For x As Integer = NewDT.Columns.Count + 1 To NMods2
                            NewDT.Columns.Add("Campo" & x, GetType(String))
                            NewDT.AcceptChanges()
                            For Each R As DataRow In NewDT.Rows
                                R("Campo" & x) = "--"
                                R.AcceptChanges()
                            Next
                        Next

                        ' Takes the next NMods header entries from the front of ListaNotas, so
                        ' headers advance in step with the columns. When the list runs out, the
                        ' failing index is caught and a "0##0##" placeholder is used, so the last
                        ' page always has exactly NMods entries.
                        For i As Integer = 0 To NMods4
                            Try
                                ListaNotaParte.Add(ListaNotas(0))
                                ListaNotas.RemoveAt(0)
                            Catch ex As Exception
                                ListaNotaParte.Add("0##0##")
                            End Try
                        Next
                        If _MostraAverbamento Then
                            TrataAverbamento(NewDT, DTAverbamento)
                        End If

                        ImprimePautaAvaliacaoPeriodica(NewDT, ListaNotaParte, t.Pk_Turma, NomeTurma, InicioFimAno, NomeCurso)
                        a += 1
                    Next
                End If

            Catch ex As Exception
                ' Only the latest exception text is kept; an error in a later class replaces an
                ' earlier one.
                _ErroBarraProgresso = ex.ToString
            Finally
                ' Runs after each class, whether it succeeded, was skipped for having no rows, or
                ' failed.
                SetAsyncTaskAsFinished()
            End Try

        Next
        ' The no-data message is set only when no class had rows and no error was recorded, so an
        ' exception text is never hidden by it.
        If Not TurmaComDados AndAlso Trim(_ErroBarraProgresso) = "" Then
            _ErroBarraProgresso = "Não existem dados para imprimir."
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same page-building as GeraMapa for schools on semesters. The date range comes from the
    ''' dialog's semester dates instead of term periods.
    ''' </summary>
    Private Sub GeraMapaSemestres(ByVal _LFaltas As Object)
        _ErroBarraProgresso = ""
        Dim TurmaComDados As Boolean = False
        For Each Turma As Int32 In _Turmas
            Dim _LFaltasPorTurma As List(Of Int32) = CType(_LFaltas, List(Of Int32))
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim InicioFimAno As String = ServicoTurma.DaAnoInicioFimCurso(Turma)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(Turma)
                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(Turma, _AnoCurricular123)
                Dim ListaTurmaDisciplinas As New List(Of String)
                Dim ListaNotas As New List(Of String)
                'aqui enviar a datas do Semestre
                Dim DataInicio As Date = _DataInicioParaSemestres.Date
                Dim DataFim As Date = _DataFimParaSemestres.Date

                ' The semester description replaces the period text in the report header; Print
                ' restores the session value on the next run.
                _AnoLectivoPeriodoActivoTexto = _DescricaoMomentoSemestre

                ' Same discipline encoding and 323 exclusion as in GeraMapa.
                Dim t As New Turma(Turma)
                For Each DistTurma In ServicoTurma.DaListaDisciplinasTurma(t.Pk_Turma, 1, False)
                    If _IncluirFCT Then
                        ListaTurmaDisciplinas.Add(
                            DistTurma.Pk_Disciplina & "#" &
                            ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DistTurma.NomeAbreviado) & "#" &
                            DistTurma.ID_ComponenteFormacao)
                    Else
                        If DistTurma.Pk_Disciplina <> 323 Then
                            ListaTurmaDisciplinas.Add(
                                DistTurma.Pk_Disciplina & "#" &
                                ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DistTurma.NomeAbreviado) & "#" &
                                DistTurma.ID_ComponenteFormacao)
                        End If
                    End If

                Next
                ' Header entries and the data table are built exactly as in GeraMapa, only with
                ' the semester range.
                ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas(ListaTurmaDisciplinas, ListaNotas,
                                                                                         t.Pk_Turma, DataInicio, DataFim,
                                                                                         True, _ConfigOrdemNAturalModulos,
                                                                                         True,
                                                                                         _ModulosFinaisNaoAvaliados,
                                                                                         _IncluirFCT, True)

                If _SemRegistoFaltas Then
                    ListaNotas.RemoveAll(Function(x) x.Contains("#Flts#"))
                End If
                Dim DT As DataTable = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica(ListaTurmaDisciplinas,
                                                                                        ListaNotas, t.Pk_Turma,
                                                                                        DataInicio, DataFim,
                                                                                        _ConfigOrdemNAturalModulos,
                                                                                        _IDDaEscola, _OrdemPautaAlfabetica,
                                                                                        _NumPautaTurmaProcesso, True,
                                                                                        _LFaltasPorTurma, _MostraAverbamento,
                                                                                        _ModulosFinaisNaoAvaliados,
                                                                                        _EscondeNomeAluno)
                ' An empty table skips the class. A message is left for MostrarPDFGerado to
                ' show instead of publishing only when no class has data.
                If DT.Rows.Count = 0 Then
                    Me.Cursor = Cursors.Default
                    Continue For
                End If
                TurmaComDados = True

                Dim DTAverbamento As New DataTable
                DTAverbamento.Columns.Add("NumProcesso", GetType(Int32))
                DTAverbamento.Columns.Add("Campo1", GetType(String))
                DTAverbamento.AcceptChanges()


                ' Same averbamento handling, page widths and padding or splitting as in GeraMapa;
                ' see the comments and examples there.
                If _MostraAverbamento Then
                    For Each R As DataRow In DT.Rows
                        DTAverbamento.Rows.Add(R("NumProcesso"), R("Campo1"))
                    Next
                    DTAverbamento.AcceptChanges()
                    DT.Columns.Remove("Campo1")
                    DT.AcceptChanges()
                End If


                Dim NMods As Int32 = 46
                Dim NMods2 As Int32 = 48
                Dim NMods3 As Int32 = 49
                Dim NMods4 As Int32 = 45
                If _MostraAverbamento Then
                    NMods = 44
                    NMods2 = 46
                    NMods3 = 47
                    NMods4 = 43
                End If

                Dim NColumns As Int32 = DT.Columns.Count - 2
                Dim a As Int32 = 0
                If NColumns <= NMods Then
                    For a = NColumns + 3 To NMods2
                        DT.Columns.Add("Campo" & a, GetType(String))
                        DT.AcceptChanges()
                        For Each R As DataRow In DT.Rows
                            R("Campo" & a) = "--"
                            R.AcceptChanges()
                        Next
                        ListaNotas.Add("0##0##")
                    Next
                    If _MostraAverbamento Then
                        TrataAverbamento(DT, DTAverbamento)
                    End If

                    ImprimePautaAvaliacaoPeriodica(DT, ListaNotas, t.Pk_Turma, NomeTurma, InicioFimAno, NomeCurso)
                Else
                    Dim NFiles As Int32 = Utils.CInteger(Math.Ceiling(NColumns / NMods))
                    Dim Nmods5 As Int32 = NMods3
                    Dim ExtraDR As Integer = 0
                    a = 1
                    For n As Integer = 1 To NFiles
                        Dim NewDT As DataTable = DT.Copy
                        Dim ListaNotaParte As New List(Of String)
                        If a <> 1 Then
                            For i As Integer = 3 To ExtraDR
                                NewDT.Columns.Remove("Campo" & i)
                            Next
                            NewDT.AcceptChanges()
                        End If
                        For b As Integer = Nmods5 To NColumns + 2
                            NewDT.Columns.Remove("Campo" & b)
                        Next
                        NewDT.AcceptChanges()
                        ExtraDR = Nmods5 - 1
                        Nmods5 += NewDT.Columns.Count - 2
                        If a <> 1 Then
                            For i As Integer = 2 To NewDT.Columns.Count - 1
                                NewDT.Columns(i).ColumnName = "Campo" & (i + 1)
                            Next
                            NewDT.AcceptChanges()
                        End If

                        For x As Integer = NewDT.Columns.Count + 1 To NMods2
                            NewDT.Columns.Add("Campo" & x, GetType(String))
                            NewDT.AcceptChanges()
                            For Each R As DataRow In NewDT.Rows
                                R("Campo" & x) = "--"
                                R.AcceptChanges()
                            Next
                        Next

                        For i As Integer = 0 To NMods4
                            Try
                                ListaNotaParte.Add(ListaNotas(0))
                                ListaNotas.RemoveAt(0)
                            Catch ex As Exception
                                ListaNotaParte.Add("0##0##")
                            End Try
                        Next
                        If _MostraAverbamento Then
                            TrataAverbamento(NewDT, DTAverbamento)
                        End If

                        ImprimePautaAvaliacaoPeriodica(NewDT, ListaNotaParte, t.Pk_Turma, NomeTurma, InicioFimAno, NomeCurso)
                        a += 1
                    Next
                End If
            Catch ex As Exception
                ' Only the latest exception text is kept, and any recorded error stops the publish
                ' in MostrarPDFGerado.
                _ErroBarraProgresso = ex.ToString
            Finally
                SetAsyncTaskAsFinished()
            End Try
        Next
        If Not TurmaComDados AndAlso Trim(_ErroBarraProgresso) = "" Then
            _ErroBarraProgresso = "Não existem dados para imprimir."
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Adds one report page set for a table that is already padded to a fixed width, with headers
    ''' taken from ListaNotas and the footer from the class's print configuration.
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodica(ByVal DT As DataTable,
                                               ByVal ListaNotas As List(Of String),
                                               ByVal IDTurma As Int32, ByVal NomeTurma As String, ByVal AnoInicioFim As String,
                                               ByVal NomeCurso As String)
        Dim US As New InovarServices.GLOBAL_.UtilService
        Me.Cursor = Cursors.WaitCursor
        Dim footer As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(IDTurma)

        Dim _BCP As New Relatorios.Profissional.P14.Construtor
        With _BCP
            .NomeEscola = _EscolaNomeEscolaImpressao
            .NomeCurso = NomeCurso
            .AnoInicioFim = AnoInicioFim
            .NomeTurma = NomeTurma
            .AnoLetivo = _AnoLectivoTexto
            .Periodo = _AnoLectivoPeriodoActivoTexto
            ' A title suffix marks sheets built without absence columns.
            .TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", "")
            .LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir
            .CargoDireccao = footer.OrgaoGestao
            .NomeDireccao = footer.NomeOrgaoGestao
            .TituloDT = footer.TituloDocente
            .NomeDT = footer.DT
            .TituloSecretario = footer.TituloSecretario
            .NomeSecretario = footer.Secretario
            .NomeMod = "Mod. P014"
            .EscondeSecretario = footer.EscondeSecretario
            .EscondeDT = footer.EscondeDT
            .EscondeDiretor = footer.EscondeDiretor
            .Legenda = ReportingHelper.GetLegenda_P014
        End With


        ' Entry i feeds the header keys numbered i+3 (Disciplina3, Modulo3, Nota3, ComFaltaNota3
        ' and so on), matching grade column Campo(i+3). A "0##0##" placeholder splits into five
        ' parts with empty text at indices 1, 3 and 4, so padded columns get blank headers.
        Dim dict As New Dictionary(Of String, Object)
        For i As Integer = 0 To ListaNotas.Count - 1

            Dim dados() As String = Split(ListaNotas(i), "#")
            dict.Add("Disciplina" & (i + 3), dados(1))
            dict.Add("Modulo" & (i + 3), dados(3))
            dict.Add("Nota" & (i + 3), dados(4))
            ' Flags the column as an absence column when its entry contains the Flts, FJ or FI
            ' marker.
            dict.Add("ComFaltaNota" & (i + 3), ListaNotas(i).Contains("#Flts#") OrElse ListaNotas(i).Contains("#FJ#") OrElse ListaNotas(i).Contains("#FI#"))
        Next

        Dim Cabecalho As New Relatorios.Profissional.P14.Cabecalho
        US.SetValuesOfDictionaryTo(dict, Cabecalho)

        ' Alternate row shading follows the output type and is on only for the Excel choice (CSV
        ' type).
        Dim imprimirComLinhasAlternadas As Boolean = _tipo = DownloadContentType.CSV

        ' The averbamento layout is chosen whenever the option is on, matching the Campo1 column
        ' added back by TrataAverbamento.
        Dim Relatorio As New Relatorios.Profissional.P14(_BCP, If(_MostraAverbamento, Relatorios.Profissional.P14.TipoRelatorio.Averbamento, Relatorios.Profissional.P14.TipoRelatorio.Normal), imprimirComLinhasAlternadas)
        Relatorio.SetToReport(DT, Cabecalho)
        ' Pages are accumulated; they are published together in MostrarPDFGerado after the task
        ' ends.
        AddPage(Relatorio, _tipo, False)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Completion step of the async task. A non-empty message is shown and nothing is published;
    ''' otherwise the accumulated pages are published under the report's short name and the result
    ''' is stored for the PDF property.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        Else
            _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)
        End If
    End Sub

    ''' <summary>
    ''' Adds Campo1 back at the end of the page table and fills each row from the side table by
    ''' matching NumProcesso. It is called once per page, always on a table whose Campo1 was removed
    ''' earlier.
    ''' </summary>
    Private Sub TrataAverbamento(ByVal DT As DataTable, ByVal DTAverbamento As DataTable)
        DT.Columns.Add("Campo1", GetType(String))
        For Each R As DataRow In DT.Rows
            Dim DR() As DataRow = DTAverbamento.Select("NumProcesso = " & Utils.CInteger(R("NumProcesso")))
            If DR IsNot Nothing Then
                R("Campo1") = DR(0)("Campo1")
                R.AcceptChanges()
            End If

        Next
    End Sub

    ''' <summary>
    ''' Collects footer titles, names and visibility flags for one class. Class 0 returns an object
    ''' with default values: Nothing strings and all hide flags False.
    ''' </summary>
    Private Function GetFooterDataPautaFrequencia(ByVal pkTurma As Int32) As FooterDataPautaFrequencia

        Dim footer As New FooterDataPautaFrequencia()
        If pkTurma = 0 Then Return footer

        Dim TurmaService = New InovarServices.EnsinoBasico.TurmaService
        Dim US = New InovarServices.GLOBAL_.UtilService
        Dim TIS As InovarServices.IDadosExtraTurmaService = New InovarServices.DadosExtraTurmaProfissionalService
        Dim ConfigTurma = TIS.Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)
        Dim dtDT = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)

        ' Names are taken only when the director-of-class and secretary lookup returns data;
        ' otherwise DT and Secretario stay Nothing.
        If dtDT IsNot Nothing Then
            footer.DT = If(Not String.IsNullOrWhiteSpace(dtDT.diretorTurmaNome),
                           US.ReduzNomeEColocaPriLetraMaiuscula(dtDT.diretorTurmaNome), "")
            footer.Secretario = If(Not String.IsNullOrWhiteSpace(dtDT.secretarioNome),
                               US.ReduzNomeEColocaPriLetraMaiuscula(dtDT.secretarioNome), "")
        End If

        ' A configured secretary title gets an "O(A) " prefix, but a configured director-of-class
        ' title is used as it is. Without configuration the director-of-class title falls back to
        ' _TituloDT without its trailing colon.
        footer.TituloSecretario = If(Not String.IsNullOrWhiteSpace(ConfigTurma.Secretario),
                                     "O(A) " & ConfigTurma.Secretario,
                                     "O(A) Secretário(a)")


        footer.TituloDocente = If(Not String.IsNullOrWhiteSpace(ConfigTurma.DT),
                                  ConfigTurma.DT,
                                  _TituloDT.TrimEnd(":"c))

        ' Without a configured director title, the school's management-body type is used with an
        ' "O(A) " prefix. The name always comes from the school's data, not from the class.
        footer.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(ConfigTurma.Diretor),
                                ConfigTurma.Diretor,
                                "O(A) " & _MyApp.Escola.TipoOrgaoGestao)

        footer.NomeOrgaoGestao = US.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)

        ' The configuration stores which footer parts are active, so each hide flag is the
        ' negation of its setting.
        footer.EscondeData = Not ConfigTurma.DataAtiva
        footer.EscondeDiretor = Not ConfigTurma.DiretorAtivo
        footer.EscondeDT = Not ConfigTurma.DTAtivo
        footer.EscondeSecretario = Not ConfigTurma.SecretarioAtivo

        Return footer
    End Function

    ''' <summary>
    ''' Footer values passed to the report constructor. Titles and names are already formatted, and
    ''' each Esconde flag hides its part of the footer.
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

End Class
