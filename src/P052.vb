' Builds a grade sheet report for one or more classes of professional courses, per school period
' or semester, as a PDF or Word file. Print copies school and session settings into fields and
' opens a dialog whose callback, GeraMapa, gathers the class ids and chosen options and starts
' GeraRelatorio as an async task with MostraResultados as its completion step. GeraRelatorio
' fetches grades per class and splits the grade columns into fixed-width pages. It renders each
' page through ImprimePautaAvaliacaoPeriodicaModular, which adds it to the output, and
' MostraResultados publishes every page at once. The methods share state only through instance
' fields, so Print must run before GeraMapa and GetFooterDataPautaFrequencia.
Imports System.Linq
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
''' <summary>
''' One instance serves every print: Print resets _LFaltas and _Turmas, and the remaining fields are
''' overwritten by Print or GeraMapa on each run.
''' </summary>
Public Class P052
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ' Reports

    Private _send As Boolean = True

    ''' <summary>
    ''' Bytes returned by PublishWithFileName; stays Nothing until a print completes without error,
    ''' and the PDF property returns it even for Word output.
    ''' </summary>
    Dim _pdf As Byte()

    Public Sub New(ByVal nomeMenu As String)
        NomeOriginalBotao = "P052"
        ' The display name is looked up through EscolaService from the menu name and the button
        ' code; NomeReduzidoRelatorio returns it and MostraResultados uses it as the file name.
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação periódica"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Set in Print; GetFooterDataPautaFrequencia reads the school's management body from it, so it
    ''' is Nothing if the footer is built before any Print.
    ''' </summary>
    Dim _MyApp As ApplicationHelper

    ''' <summary>
    ''' These service instances live with the button and are reused for every class and page of each
    ''' print.
    ''' </summary>
    Private ServicoImpressoes As New ImpressoesService
    Private ServicoTurma As New TurmaService
    Private ServicoCurso As New CursoService

    ''' <summary>
    ''' Absence types chosen in the dialog; reset in Print, replaced by GeraMapa and passed
    ''' unchanged to the grade table query.
    ''' </summary>
    Private _LFaltas As New List(Of Integer)
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _IDDaEscola As Integer = 0
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _AnoLectivoPeriodoActivo As Integer
    Private _AnoLectivoPeriodoActivoTexto As String = ""
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _EscolaConcelhoFreguesiaImprimir As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _ImpEmWord As Boolean = False
    Private _MostraAverbamento As Boolean = False
    Private _TituloDT As String = "O(A) Diretor(a) de Turma:"
    Private _ModulosFinaisNaoAvaliados As Boolean = False
    Private _NotasNoPeriodo As Boolean = False
    Private _SemRegistoFaltas As Boolean = False
    ''' <summary>
    ''' Passed to DaNomeDaTurma when GeraRelatorio builds each class name.
    ''' </summary>
    Private _AnoCurricular123 As Boolean = False

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Dim _btnSend = send
        _send = _btnSend

        ' Settings are copied into fields here; GeraRelatorio and the footer builder later read
        ' these fields rather than the application or session.
        Dim MyApp = ApplicationHelper.GetFromApplication
        Me._MyApp = MyApp
        Dim Session = SessionHelper.GetFromSession

        ' Both collections are reset so classes and absence types from an earlier print on this
        ' instance do not carry over.
        _LFaltas = New List(Of Integer)
        _Turmas.Clear()

        _ConfigOrdemNAturalModulos = MyApp.Config_profissional.ConfigOrdemNAturalModulos
        _AnoLectivoPeriodoActivo = Session.AnoLectivoProfissional.AnoLectivoPeriodoActivo
        _AnoLectivoPeriodoActivoTexto = Session.AnoLectivoProfissional.AnoLectivoPeriodoActivoTexto
        _IDDaEscola = MyApp.Escola.ID
        _OrdemPautaAlfabetica = MyApp.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = MyApp.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = MyApp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = MyApp.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = Session.AnoLectivoProfissional.AnoLectivoTexto
        _EscolaConcelhoFreguesiaImprimir = MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _EscolaNomeCargoOrgaoGestao = MyApp.Escola.TipoOrgaoGestao
        _LicenciadoNosRelatorios = MyApp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = MyApp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = MyApp.Config_profissional.MostraLicencaNosRelatorios


        'O DT em alguns programas (ensino profissional) chama-se Orientador Educativo.
        _AnoCurricular123 = MyApp.Config_profissional.AnoCurricular123

        ' The title changes only when the school's NIF is in the list from UtilsProfissional.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(MyApp.Escola_Profissional.NIF) = True Then
            _TituloDT = "O(A) Orientador(a) Educativo(a):"
        End If

        ' GeraRelatorio builds non-semester date ranges from these period starts, so without them
        ' the dialog is never shown.
        If Not Session.AnoLectivoProfissional.IsInicioTermoPeriodosDefinido Then
            MyMsg.W("Não foi definido o início/termo dos períodos para o ano letivo atual.", "Impressões")
            Exit Sub
        End If

        ' Split periods default to the third period; under semesters the flag instead follows
        ' whether the active organization period of the class in FKTurma_ParaPautasP014 has
        ' PeriodoClassico 3, and is False when none is active. It only configures the dialog.
        Dim _UsaPeriodosDesdobrados As Boolean = Session.AnoLectivoProfissional.AnoLectivoPeriodoActivo = 3
        If Vars.SingularCases.EscolaUsaSemestres(Session.AnoLectivoProfissional.AnoLectivoInteiro) Then
            Dim _OrganizacaoPeriodo As New MomentosDeAvaliacaoHelper(Session.ReportProfissional.FKTurma_ParaPautasP014, AppItem.Turma)
            Dim _Periodo As InovarDal.IdentOrmModel.OrganizacaoPeriodo = InovarDal.DataAcessFactorys.OrganizacaoFactory.GetPeriodoAtivo(_OrganizacaoPeriodo.GetIdOrganizacao())
            If _Periodo IsNot Nothing Then
                _UsaPeriodosDesdobrados = _Periodo.PeriodoClassico = 3
            Else
                _UsaPeriodosDesdobrados = False
            End If
        End If

        ' The dialog is preselected with the first class of the report selection, or with FK_Turma
        ' when the selection is empty; both come from the _Session field taken when the button was
        ' created.
        Dim _IdTurmaAntes As Integer = 0
        If Me._Session.Report.Turmas.Count > 0 Then
            _IdTurmaAntes = Me._Session.Report.Turmas.First.Key
        Else
            _IdTurmaAntes = Me._Session.Report.FK_Turma
        End If


        Dim escolherTipo = New JEscolherTipoFaltas()
        escolherTipo.PopulateForm(_UsaPeriodosDesdobrados, False, True, True, "Incluir notas de FCT", Vars.SingularCases.EscolaUsaSemestres(Session.AnoLectivoProfissional.AnoLectivoInteiro), _IdTurmaAntes, True)
        ' The dialog calls GeraMapa with the user's choices; nothing is generated unless it
        ' invokes that callback.
        escolherTipo.PodeImprimir = AddressOf GeraMapa
        escolherTipo.ShowDialog()

    End Sub

    Private _Turmas As New Dictionary(Of Integer, String)
    Private _UsaSemestres As Boolean = False
    Private _MostraFCT As Boolean
    Dim _Session As SessionHelper = SessionHelper.GetFromSession()
    Dim _DataInicioParaSemestres As Date = Date.MinValue
    Dim _DataFimParaSemestres As Date = Date.MinValue
    Dim _DescricaoMomentoSemestres As String = ""
    Dim _EscondeNomeAluno As Boolean = False
    Dim _ImprimirComLinhasAlternadas As Boolean = False



    ''' <summary>
    ''' Dialog callback: stores the semester date range, description and display options, then
    ''' either hands over to GeraMapaSemestres or builds _Turmas from the report selection, stores
    ''' the remaining choices and starts the async generation.
    ''' </summary>
    Private Sub GeraMapa(LFaltas As List(Of Integer), EmWord As Boolean, EmExcel As Boolean, MostraAverbamento As Boolean, MostraFCT As Boolean, ModulosFinaisNaoAvaliados As Boolean, NotasNoPeriodo As Boolean, SemRegistoFaltas As Boolean, DataInicioParaSemestres As Date, DataFimParaSemestres As Date, DescricaoMomento As String, EscondeNomeAluno As Boolean, imprimirComLinhasAlternadas As Boolean)
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        _UsaSemestres = Vars.SingularCases.EscolaUsaSemestres(_Session.AnoLectivoProfissional.AnoLectivoInteiro)

        Me._DataInicioParaSemestres = DataInicioParaSemestres
        Me._DataFimParaSemestres = DataFimParaSemestres
        Me._DescricaoMomentoSemestres = DescricaoMomento
        Me._EscondeNomeAluno = EscondeNomeAluno
        Me._ImprimirComLinhasAlternadas = imprimirComLinhasAlternadas

        If _UsaSemestres Then
            GeraMapaSemestres(LFaltas, EmWord, EmExcel, MostraAverbamento, MostraFCT, ModulosFinaisNaoAvaliados, NotasNoPeriodo, SemRegistoFaltas)
            Exit Sub
        End If

        ' With no multi-class selection the single selected class is added to the session's
        ' Turmas, so a later Print preselects it too.
        If _Session.Report.Turmas.Count = 0 AndAlso _Session.Report.FK_Turma <> 0 Then
            _Session.Report.Turmas.Add(Me._Session.Report.FK_Turma, _Session.Report.Nome_Turma)
        End If

        ' Duplicate ids are skipped; GeraRelatorio uses only the keys and looks names up by id.
        For Each kvp As KeyValuePair(Of Integer, String) In _Session.Report.Turmas
            If Not _Turmas.ContainsKey(kvp.Key) Then
                _Turmas.Add(kvp.Key, kvp.Value)
            End If

        Next


        _LFaltas = LFaltas
        _ImpEmWord = EmWord
        _MostraAverbamento = MostraAverbamento
        _ModulosFinaisNaoAvaliados = ModulosFinaisNaoAvaliados
        _NotasNoPeriodo = NotasNoPeriodo
        _SemRegistoFaltas = SemRegistoFaltas
        _MostraFCT = MostraFCT

        ' With no class selected the user is warned and no task starts.
        If IsNothing(_Turmas) OrElse Not _Turmas.Any Then
            MyMsg.W("Não indicou a turma.", "Impressões")
            Exit Sub
        End If

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

        ' GeraRelatorio runs as the task and MostraResultados after it; GeraRelatorio's Finally
        ' marks the task finished even when it fails.
        Me.StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostraResultados, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Semester variant of GeraMapa: starts from the class in FKTurma_ParaPautasP014, then merges
    ''' the report selection, and never adds FK_Turma.
    ''' </summary>
    Private Sub GeraMapaSemestres(LFaltas As List(Of Integer), EmWord As Boolean, EmExcel As Boolean, MostraAverbamento As Boolean, MostraFCT As Boolean, ModulosFinaisNaoAvaliados As Boolean, NotasNoPeriodo As Boolean, SemRegistoFaltas As Boolean)
        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        If _Session.ReportProfissional.FKTurma_ParaPautasP014 <> 0 Then
            ' Added without a duplicate check, with an empty name; Print clears _Turmas before the
            ' dialog opens, and names are looked up by id later.
            _Turmas.Add(_Session.ReportProfissional.FKTurma_ParaPautasP014, "")
        End If

        For Each kvp As KeyValuePair(Of Integer, String) In _Session.Report.Turmas
            If Not _Turmas.ContainsKey(kvp.Key) Then
                _Turmas.Add(kvp.Key, kvp.Value)
            End If

        Next

        _LFaltas = LFaltas
        _ImpEmWord = EmWord
        _MostraAverbamento = MostraAverbamento
        _ModulosFinaisNaoAvaliados = ModulosFinaisNaoAvaliados
        _NotasNoPeriodo = NotasNoPeriodo
        _SemRegistoFaltas = SemRegistoFaltas
        _MostraFCT = MostraFCT

        If IsNothing(_Turmas) OrElse Not _Turmas.Any Then
            MyMsg.W("Não indicou a turma.", "Impressões")

            Exit Sub

        End If

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

        Me.StartAsyncTask(AddressOf GeraRelatorio, AddressOf MostraResultados, 300, "", Nothing)

    End Sub

    ''' <summary>
    ''' Runs as the async task. For each class it builds the discipline id list and date range,
    ''' fetches the grade list and table, and prints one page if the grade columns fit or several
    ''' fixed-width pages otherwise. An exception stops every remaining class and is kept in
    ''' _ErroBarraProgresso for MostraResultados.
    ''' </summary>
    Private Sub GeraRelatorio()
        Dim DT As DataTable
        _ErroBarraProgresso = ""
        Try


            ' Declared outside the class loop, so a period value with no Case below keeps the
            ' previous class's dates, or the default Date for the first class.
            Dim _DataInicio As Date
            Dim _DataFim As Date

            Dim _DIsciplinasId As String = ""

            For Each _kvp As KeyValuePair(Of Integer, String) In _Turmas
                Dim _IDTurma As Integer = _kvp.Key

                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(_IDTurma, _AnoCurricular123)
                Dim cursoNome As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
                Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)

                ' Period label printed in the header; replaced by the dialog's description under
                ' semesters.
                Dim anoLetivoPeriodoAtivo = _AnoLectivoPeriodoActivoTexto

                Dim ListaIds As New List(Of String)
                Dim ListaNotas As New List(Of String)

                If _UsaSemestres Then
                    ' Under semesters the range is exactly the dialog's dates with the time of day
                    ' dropped.
                    _DataInicio = CType(_DataInicioParaSemestres, Date).Date
                    _DataFim = CType(_DataFimParaSemestres, Date).Date
                    anoLetivoPeriodoAtivo = _DescricaoMomentoSemestres

                    ' Each id is key#abbreviation#training component; the discipline with key 323
                    ' is left out unless MostraFCT was chosen.
                    For Each disc As DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(_IDTurma, 1, False)
                        If _MostraFCT Then
                            ListaIds.Add(disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao)
                        Else
                            If disc.Pk_Disciplina <> 323 Then
                                ListaIds.Add(disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao)
                            End If
                        End If
                    Next

                Else

                    ' Ranges are cumulative from the first period's start: period 1 ends the day
                    ' before period 2 starts, period 2 the day before period 3 starts, and period
                    ' 3 runs to 31 August of the year after AnoLectivoInteiro.
                    Select Case _Session.AnoLectivoProfissional.AnoLectivoPeriodoActivo
                        Case 1
                            _DataInicio = _Session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                            _DataFim = _Session.AnoLectivoProfissional.AnoLectivoInicio2Periodo
                            _DataFim = _DataFim.AddDays(-1)

                        Case 2
                            _DataInicio = _Session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                            _DataFim = _Session.AnoLectivoProfissional.AnoLectivoInicio3Periodo
                            _DataFim = _DataFim.AddDays(-1)

                        Case 3
                            _DataInicio = _Session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                            _DataFim = New Date(_Session.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31)
                            _DataFim = _DataFim.Date
                    End Select

                    ' Only the start moves to the active period's start and the end stays as
                    ' above, e.g. period 2 then spans from its own start to the day before period
                    ' 3 starts.
                    If _NotasNoPeriodo = True Then
                        Select Case _Session.AnoLectivoProfissional.AnoLectivoPeriodoActivo
                            Case 1
                                _DataInicio = _Session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                            Case 2
                                _DataInicio = _Session.AnoLectivoProfissional.AnoLectivoInicio2Periodo
                            Case 3
                                _DataInicio = _Session.AnoLectivoProfissional.AnoLectivoInicio3Periodo
                            Case Else

                        End Select
                    End If

                    For Each disc As DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(_IDTurma, 1, False)
                        If _MostraFCT Then
                            ListaIds.Add(disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao)
                        Else
                            If disc.Pk_Disciplina <> 323 Then
                                ListaIds.Add(disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao)
                            End If
                        End If
                    Next

                End If

                ' The paging below takes entries from the front of this list page by page, in step
                ' with the table's grade columns.
                ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas(ListaIds, ListaNotas, _IDTurma, _DataInicio, _DataFim, False,
                                                                                     _ConfigOrdemNAturalModulos, True, _ModulosFinaisNaoAvaliados, False, False)
                DT = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaModular(ListaIds, ListaNotas, _IDTurma, _AnoLectivoPeriodoActivo,
                                                                          _DataInicio, _DataFim, _ConfigOrdemNAturalModulos,
                                                                          _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _LFaltas,
                                                                          _MostraAverbamento, _ModulosFinaisNaoAvaliados, _EscondeNomeAluno, _NotasNoPeriodo)

                ' A class with no rows gets no pages, and the loop moves on to the next class in
                ' _Turmas. Finally still marks the task finished.
                If DT.Rows.Count = 0 Then
                    Continue For
                End If

                'Inicio da TabelaAux com a coluna do Averbamento
                Dim DTAverbamento As New DataTable
                ' Side table of each student's Campo1 keyed by NumProcesso, so the column can
                ' leave DT before paging and return on each page.
                DTAverbamento.Columns.Add("NumProcesso", GetType(Integer))
                DTAverbamento.Columns.Add("Campo1", GetType(String))
                DTAverbamento.AcceptChanges()

                If _MostraAverbamento Then
                    For Each _DR As DataRow In DT.Rows
                        DTAverbamento.Rows.Add(_DR.Item("NumProcesso"), _DR.Item("Campo1"))
                    Next
                    DTAverbamento.AcceptChanges()

                    ' Removing Campo1 keeps it out of the grade column count and out of the paging
                    ' cuts; TrataAverbamento adds it back at the end of each page.
                    DT.Columns.Remove("Campo1")
                    DT.AcceptChanges()
                End If


                'Valores em que começam a aparecer as notas dos Modulos e disciplinas, começando aqui com as memos, que é sem o mapa a preto e branco VS com o mapa a preto e branco
                Dim _QntDisciplinas As Integer = 70
                ' Each limit drops by 4 when Campo1 is shown. _QntDisciplinas is the single-page
                ' threshold and padded width, _QntDisciplinasModular the first index cut from page
                ' 1, _QntDisciplinasModulares the last index pages are padded to, and
                ' _QntModulosModulos + 1 the grade entries each page takes.
                Dim _QntDisciplinasModular As Integer = 73
                Dim _QntDisciplinasModulares As Integer = 72
                Dim _QntModulosModulos As Integer = 67

                If _MostraAverbamento Then
                    _QntDisciplinas = 66
                    _QntDisciplinasModular = 69
                    _QntDisciplinasModulares = 68
                    _QntModulosModulos = 63

                End If

                ' Two columns are not grades; the code treats the grade columns as Campo5 to
                ' Campo(count + 4), so column r is named Campo(r + 3).
                Dim _ColunasExistentes As Integer = DT.Columns.Count - 2
                Dim colunas As Integer = 0

                '0 módulos
                '--------------------------------------------------------------------------------------------------------------------
                'Apenas disciplinas
                '--------------------------------------------------------------------------------------------------------------------

                If _ColunasExistentes < _QntDisciplinas Then
                    ' Single page: pads to _QntDisciplinas grade columns filled with --, adding a
                    ' 0##0## placeholder to ListaNotas per new column; e.g. 50 existing columns
                    ' gain Campo55 to Campo74.
                    For colunas = _ColunasExistentes + 1 To _QntDisciplinas


                        DT.Columns.Add("Campo" + (colunas + 4).ToString + "", GetType(String))
                        DT.AcceptChanges()

                        For Each _DR As DataRow In DT.Rows
                            _DR("Campo" + (colunas + 4).ToString + "") = "--"
                            _DR.AcceptChanges()
                        Next

                        ListaNotas.Add("0##0##")

                    Next

                    ' Campo1 is re-added after the padding, so it sits after the last grade
                    ' column.
                    If _MostraAverbamento Then
                        TrataAverbamento(DT, DTAverbamento)
                    End If

                    ImprimePautaAvaliacaoPeriodicaModular(DT, ListaNotas, _IDTurma, NomeTurma, AnoInicioFim, cursoNome, anoLetivoPeriodoAtivo)

                Else

                    '--------------------------------------------------------------------------------------------------------------------
                    'Módulos e Disciplinas
                    '--------------------------------------------------------------------------------------------------------------------

                    Dim NumeroPaginas As Integer
                    ' Example: 150 grade columns give Ceiling(150 / 70) = 3 pages.
                    NumeroPaginas = Utils.CInteger(Math.Ceiling(_ColunasExistentes / _QntDisciplinas))

                    ' Exactly 70 columns would give one page, but a page holds
                    ' _QntDisciplinasModular - 5 columns (68, Campo5 to Campo72), so a second page
                    ' carries the last two.
                    If _ColunasExistentes = _QntDisciplinas Then
                        NumeroPaginas = 2
                    End If


                    ' _QntDisciplinasAux is the first column index cut off after the current page;
                    ' _QntDisciplinasAbaixoRemove is the last index printed on earlier pages.
                    Dim _QntDisciplinasAux As Integer = _QntDisciplinasModular
                    Dim _QntDisciplinasAbaixoRemove As Integer = 0
                    'Inicio da recolocação dos módulos
                    For colunas = 1 To NumeroPaginas
                        'Df nova para cada tabela, possui 70 disciplinas apenas em cada
                        Dim DT_Copia As DataTable = DT.Copy()


                        Dim ListaNotasAbaixoRemove As New List(Of String)
                        ' Pages after the first drop every column already printed, from Campo5 to
                        ' the previous page's last index.
                        If colunas <> 1 Then
                            For i = 5 To _QntDisciplinasAbaixoRemove
                                DT_Copia.Columns.Remove("Campo" + i.ToString + "")
                            Next
                            DT_Copia.AcceptChanges()
                        End If

                        ' Then everything from this page's limit to the last grade column is
                        ' dropped; when the start exceeds the end nothing goes. With 150 columns,
                        ' page 1 keeps Campo5-Campo72, page 2 Campo73-Campo140 and page 3
                        ' Campo141-Campo154.
                        For y = _QntDisciplinasAux To _ColunasExistentes + 4
                            DT_Copia.Columns.Remove("Campo" + y.ToString + "")
                        Next
                        DT_Copia.AcceptChanges()

                        ' The removal limit moves to the last column of this page, and the tail
                        ' start grows by the grade columns left on this page, so the next page
                        ' starts where this one ended. They must be updated after both removals,
                        ' because they read the reduced Count.
                        _QntDisciplinasAbaixoRemove = _QntDisciplinasAux - 1

                        _QntDisciplinasAux = _QntDisciplinasAux + DT_Copia.Columns.Count - 2

                        ' Remaining columns are renamed back from Campo5 on, so every page uses
                        ' the same names as page 1.
                        If colunas <> 1 Then
                            For r = 2 To DT_Copia.Columns.Count - 1
                                DT_Copia.Columns.Item(r).ColumnName = "Campo" + (r + 3).ToString + ""
                            Next
                            DT_Copia.AcceptChanges()

                        End If
                        ' Short pages are padded with -- up to _QntDisciplinasModulares; in the
                        ' 150-column example page 3 is renamed to Campo5-Campo18 and gains Campo19
                        ' to Campo72.
                        For x = DT_Copia.Columns.Count + 3 To _QntDisciplinasModulares
                            DT_Copia.Columns.Add("Campo" + x.ToString + "", GetType(String))
                            DT_Copia.AcceptChanges()
                            For Each _DR As DataRow In DT_Copia.Rows
                                _DR.Item("Campo" + x.ToString + "") = "--"
                                _DR.AcceptChanges()
                            Next
                        Next

                        ' Moves _QntModulosModulos + 1 entries (68 without Campo1) from the front
                        ' of ListaNotas to this page; once the list is empty, indexing throws and
                        ' a 0##0## placeholder is used instead. The shrinking list makes the next
                        ' page start at the following entries.
                        For i = 0 To _QntModulosModulos
                            Try
                                ListaNotasAbaixoRemove.Add(ListaNotas(0))
                                ListaNotas.RemoveAt(0)
                            Catch ex As Exception
                                ListaNotasAbaixoRemove.Add("0##0##")
                            End Try

                        Next

                        If _MostraAverbamento Then
                            TrataAverbamento(DT_Copia, DTAverbamento)
                        End If
                        ImprimePautaAvaliacaoPeriodicaModular(DT_Copia, ListaNotasAbaixoRemove, _IDTurma, NomeTurma, AnoInicioFim, cursoNome, anoLetivoPeriodoAtivo)

                    Next
                End If
            Next
        Catch ex As Exception
            ' Only the text is kept; MostraResultados shows it and publishes nothing.
            _ErroBarraProgresso = ex.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub
    ''' <summary>
    ''' Error text from the last GeraRelatorio; cleared when it starts, so a blank value means the
    ''' task completed.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Completion step of the async task: shows the error, or publishes every page added by
    ''' ImprimePautaAvaliacaoPeriodicaModular as one Word or PDF file.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        _pdf = PublishWithFileName(Me._send, If(_ImpEmWord = True, DownloadContentType.Word, DownloadContentType.Pdf), If(_ImpEmWord = True, ".docx", ".pdf"), Me.NomeReduzidoRelatorio, False)
        Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Renders one page: builds header and footer parameters, turns every other ListaNotas entry
    ''' into discipline and module column titles, binds DT and adds the page in the chosen format.
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodicaModular(DT As DataTable, ListaNotas As List(Of String), IDTurma As Integer, NomeTurma As String,
                                               AnoInicioFim As String, NomeCurso As String, anoLetivoPeriodoAtivo As String)


        Dim _NameUtil As New InovarServices.GLOBAL_.UtilService
        ' Footer names, titles and visibility are fetched per class for every page.
        Dim _FooterDataPauta As FooterDataPautaFrequencia = Me.GetFooterDataPautaFrequencia(IDTurma)

        Dim ReportParameters As New Relatorios.Profissional.P52.Construtor
        'Cabeçalho
        ReportParameters.NomeCurso = NomeCurso
        ReportParameters.AnoInicioFim = AnoInicioFim
        ReportParameters.NomeTurma = NomeTurma
        ReportParameters.AnoLetivo = _AnoLectivoTexto
        ReportParameters.Periodo = anoLetivoPeriodoAtivo
        ReportParameters.LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir

        ReportParameters.CargoDireccao = _FooterDataPauta.OrgaoGestao
        ReportParameters.NomeDireccao = _FooterDataPauta.NomeOrgaoGestao
        ReportParameters.TituloDT = _FooterDataPauta.TituloDocente
        ReportParameters.NomeDT = _FooterDataPauta.DT
        ReportParameters.TituloSecretario = _FooterDataPauta.TituloSecretario
        ReportParameters.NomeSecretario = _FooterDataPauta.Secretario
        ReportParameters.TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", "")
        ReportParameters.EscondeSecretario = _FooterDataPauta.EscondeSecretario
        ReportParameters.EscondeDT = _FooterDataPauta.EscondeDT
        ReportParameters.EscondeDiretor = _FooterDataPauta.EscondeDiretor

        Dim Dictionary As New Dictionary(Of String, Object)
        Dim Dictionary2 As New Dictionary(Of String, Object)

        ' Only even indexes are read; entry u gives title number u / 2 + 3 from parts 1 and 3 of
        ' its # split, e.g. u = 0 gives Disciplina3 and u = 2 Disciplina4. A 0##0## placeholder
        ' yields empty titles; an entry with fewer than four parts throws and its title is
        ' skipped, possibly after Disciplina was added.
        For u = 0 To ListaNotas.Count - 1 Step 2
            Dim _PartesNota As String()
            _PartesNota = Split(ListaNotas.Item(u), "#")
            Try
                Dictionary.Add("Disciplina" + (u / 2 + 3).ToString, _PartesNota(1))
                Dictionary2.Add("Modulo" + (u / 2 + 3).ToString, _PartesNota(3))
            Catch ex As Exception

            End Try

        Next
        Dim _NomeModulo As New Relatorios.Profissional.P52.NomeDisciplina
        Dim _NomeModulos As New Relatorios.Profissional.P52.NomeModulo
        ' UtilService fills the discipline and module title objects from the two dictionaries.
        _NameUtil.SetValuesOfDictionaryTo(Of Relatorios.Profissional.P52.NomeDisciplina)(Dictionary, _NomeModulo)
        _NameUtil.SetValuesOfDictionaryTo(Of Relatorios.Profissional.P52.NomeModulo)(Dictionary2, _NomeModulos)

        ReportParameters.CargoDireccao = _FooterDataPauta.OrgaoGestao
        ReportParameters.NomeMod = "Mod. P052"

        ' Each call adds one page to the button's output; nothing is published until
        ' MostraResultados.
        Dim Report = New Relatorios.Profissional.P52(ReportParameters, _MostraAverbamento, _ImprimirComLinhasAlternadas)
        Report.SetCabecalhoDaTabela(_NomeModulo, _NomeModulos)
        Report.AddSource(DT)
        Report.SetToReport()
        AddPage(Report, If(_ImpEmWord = True, DownloadContentType.Word, DownloadContentType.Pdf), False)


    End Sub
    ''' <summary>
    ''' Adds Campo1 back as the last column of the page and fills each row from the side table,
    ''' matching on NumProcesso and taking the first match.
    ''' </summary>
    Private Sub TrataAverbamento(ByVal DT As DataTable, ByVal DTAverbamento As DataTable)
        DT.Columns.Add("Campo1", GetType(String))

        For Each DR As DataRow In DT.Rows
            Dim DRS As DataRow()
            ' The filter uses NumProcesso converted with Utils.CInteger, so it compares against
            ' the side table's Integer column.
            DRS = DTAverbamento.Select("NumProcesso = " & Utils.CInteger(DR!NumProcesso) & "")
            If DRS IsNot Nothing Then
                DR!Campo1 = DRS(0)!Campo1
                DR.AcceptChanges()
            End If
        Next
    End Sub
#Region " Get footer data "

    ''' <summary>
    ''' Footer content for one class: signer titles and names, and flags that hide each block.
    ''' </summary>
    Public Class FooterDataPautaFrequencia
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
    ''' Returns an empty object for class 0, with every Esconde flag False. Otherwise combines the
    ''' class's print configuration, its director and secretary, and the school's management body
    ''' from _MyApp, so Print must have run first.
    ''' </summary>
    Public Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia
        Dim _DadosRodape As New FooterDataPautaFrequencia
        If pkTurma = 0 Then
            Return _DadosRodape
        End If

        Dim _DadosExtraService As IDadosExtraTurmaService = New InovarServices.DadosExtraTurmaProfissionalService()
        Dim _Service = New InovarServices.EnsinoBasico.TurmaService
        Dim _NameUtil As New InovarServices.GLOBAL_.UtilService
        Dim _Configs As InovarDal.DataStructRegular.ConfigTurmaImpressao = _DadosExtraService.Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)
        Dim _DirTurmaSecret As InovarServices.DALDTOs.DTODiretorTurmaSecretario = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)
        If _DirTurmaSecret IsNot Nothing Then
            ' Names are shortened and capitalized by UtilService; a blank name becomes an empty
            ' string, and with no record both stay Nothing.
            _DadosRodape.DT = If(Not String.IsNullOrWhiteSpace(_DirTurmaSecret.diretorTurmaNome), _NameUtil.ReduzNomeEColocaPriLetraMaiuscula(_DirTurmaSecret.diretorTurmaNome), "")
            _DadosRodape.Secretario = If(Not String.IsNullOrWhiteSpace(_DirTurmaSecret.secretarioNome), _NameUtil.ReduzNomeEColocaPriLetraMaiuscula(_DirTurmaSecret.secretarioNome), "")
        End If

        ' Configured titles win when not blank; the secretary title gets O(A) prepended, the DT
        ' title is used as is, and defaults apply otherwise.
        _DadosRodape.TituloSecretario = If(Not String.IsNullOrWhiteSpace(_Configs.Secretario), "O(A) " & _Configs.Secretario, "O(A) Secretário(a)")
        _DadosRodape.TituloDocente = If(Not String.IsNullOrWhiteSpace(_Configs.DT), _Configs.DT, "O(A) Diretor(a) de Turma")

        _DadosRodape.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(_Configs.Diretor), _Configs.Diretor, "O(A) " & _MyApp.Escola.TipoOrgaoGestao)
        _DadosRodape.NomeOrgaoGestao = _NameUtil.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)

        ' Each flag inverts the configuration's active switch, so an inactive block is hidden.
        _DadosRodape.EscondeData = Not _Configs.DataAtiva
        _DadosRodape.EscondeDiretor = Not _Configs.DiretorAtivo
        _DadosRodape.EscondeDT = Not _Configs.DTAtivo
        _DadosRodape.EscondeSecretario = Not _Configs.SecretarioAtivo

        Return _DadosRodape
    End Function
#End Region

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

    ''' <summary>
    ''' Every ReportDataNeeded value is set False first, so only Turma and Turmas are reported as
    ''' needed.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each r In [Enum].GetValues(GetType(ReportDataNeeded))
                Needs(CType(r, ReportDataNeeded)) = False
            Next

            Needs(ReportDataNeeded.Turma) = True
            Needs(ReportDataNeeded.Turmas) = True
            Return Needs
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Nothing until MostraResultados publishes; holds Word bytes when Word was chosen.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Parameterless overload; prints with send set to True.
    ''' </summary>
    Public Sub Print()
        Print(True)
    End Sub


End Class
