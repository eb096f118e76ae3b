' Builds and publishes the "P014e" attendance sheet report button for professional-course classes.
' Print loads configuration into fields and calls ImprimeMapa014e. That method works out the
' class's first-, second- and third-year classes, collects their disciplines and opens a choice
' dialog. The dialog calls back VerificaImpressao, which starts one of two background generators:
' a full record or one filtered by attendance. Each generator fills a DataTable, splits it into
' pages of at most 46 discipline columns, and adds each page through
' ImprimePautaAssiduidadePeriodica. MostraResultado then shows any error or publishes the pages
' and keeps the bytes for the PDF property.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports Relatorios.Profissional.P14
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports Relatorios.Profissional
Imports Relatorios.Common

Public Class P014e
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Set on each Print call and passed to PublishWithFileName in MostraResultado; starts True so
    ''' the parameterless Print path behaves like Print(True).
    ''' </summary>
    Dim _send As Boolean = True

    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()

        Me.NomeOriginalBotao = "P014e"
        ' The visible button text comes from the school service, keyed by the menu name and the
        ' report code, which is passed as both the code and the fallback argument.
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.ButtonToolTip = "Pauta de assiduidade"
        ' Clicking the button runs the same Print(Boolean) that the IAmReportButton interface
        ' exposes.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point for both the button and interface callers. It resets per-run lists and copies
    ''' school, session and professional-course settings into fields, because the background
    ''' generators read only those fields and not the session.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send

        Dim app = ApplicationHelper.GetFromApplication()

        Dim userSession = SessionHelper.GetFromSession()

        ' Cleared on every run so that disciplines, module headers and class ids from an earlier
        ' print do not leak into this one.
        _ListaDisciplinas = New List(Of String)
        _ListaNotas = New List(Of String)
        _ListaTFinal = New List(Of Integer)
        _IDTurmaActual = 0
        _TodosAlunos = False
        _LFaltas = New List(Of Integer)
        _JuntarFDcomFJ = False
        _ConfigOrdemNAturalModulos = app.Config_profissional.ConfigOrdemNAturalModulos
        _IDDaEscola = app.Escola.ID
        _OrdemPautaAlfabetica = app.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = app.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = userSession.AnoLectivoProfissional.AnoLectivoTexto
        _EscolaConcelhoFreguesiaImprimir = app.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _EscolaNomeCargoOrgaoGestao = app.Escola.TipoOrgaoGestao
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = app.Config_profissional.SumariosPorHoraInicioFim
        _ConfigTipoMXPortaria235 = app.Config_profissional.ConfigTipoMXPortaria235
        _FaltasPorAnoLetivo = app.Config_profissional.ConfigTotalFaltasPorAnoLectivo
        ' Attendance percentage threshold for the current school year. It is shown in the dialog,
        ' used in the filtered report title and passed to the filtered query.
        _LimiteAssiduidade = sAnoLet.GetValorMinimoAssiduidadeParaBloquearNotas(userSession.AnoLectivoProfissional.AnoLectivoInteiro)

        ImprimeMapa014e()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every known data kind starts as False so the caller asks only for what is switched
            ' on below.
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(item) = False
            Next

            ' Only a single selected class is required; a multi-class selection is explicitly not
            ' needed.
            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Turmas) = False

            Return r
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Ensino_Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Fills _ListaTFinal with the non-zero class ids in year order and _ListaDisciplinas with one
    ''' "PkDisciplina#Sigla#ComponenteFormacao" key per discipline. It skips discipline 323 and
    ''' sorts by the discipline's Ordem value.
    ''' </summary>
    Private Sub GetListaDisciplinas(IDTurma1Ano As Integer, IDTurma2Ano As Integer, IDTurma3Ano As Integer)
        ' Each tuple holds the key text and its Ordem value, so sorting happens once after all
        ' three years are collected.
        Dim lstDisciplinasOrdenadas As New List(Of Tuple(Of String, Integer))

        If IDTurma1Ano <> 0 Then
            _ListaTFinal.Add(IDTurma1Ano)

            For Each disc In ServicoTurma.DaListaDisciplinasTurma(IDTurma1Ano, 1, False)
                If disc.Pk_Disciplina <> 323 Then
                    lstDisciplinasOrdenadas.Add(Tuple.Create(disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao, disc.Ordem))

                End If
            Next
        End If

        If IDTurma2Ano <> 0 Then
            _ListaTFinal.Add(IDTurma2Ano)

            ' A discipline from the second or third year is added only if a key with the same id,
            ' abbreviation and training component is not already in the list, so a subject spread
            ' over several years appears once.
            For Each disc In ServicoTurma.DaListaDisciplinasTurma(IDTurma2Ano, 1, False)
                Dim x = disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao

                If disc.Pk_Disciplina <> 323 Then
                    If lstDisciplinasOrdenadas.Where(Function(i) i.Item1 = x).Count = 0 Then
                        lstDisciplinasOrdenadas.Add(Tuple.Create(x, disc.Ordem))

                    End If

                End If
            Next
        End If

        If IDTurma3Ano <> 0 Then
            _ListaTFinal.Add(IDTurma3Ano)

            For Each disc In ServicoTurma.DaListaDisciplinasTurma(IDTurma3Ano, 1, False)
                Dim x = disc.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(disc.NomeAbreviado) & "#" & disc.ID_ComponenteFormacao

                If disc.Pk_Disciplina <> 323 Then
                    If lstDisciplinasOrdenadas.Where(Function(i) i.Item1 = x).Count = 0 Then
                        lstDisciplinasOrdenadas.Add(Tuple.Create(x, disc.Ordem))

                    End If

                End If
            Next
        End If

        ' OrderBy is a stable sort, so disciplines with equal Ordem keep the year-by-year order in
        ' which they were found.
        For Each disc In lstDisciplinasOrdenadas.OrderBy(Function(i) i.Item2)
            _ListaDisciplinas.Add(disc.Item1)
        Next
    End Sub

    ''' <summary>
    ''' Runs on the UI thread up to the dialog. It resolves the class from the report session,
    ''' prepares the discipline list, and hands control to the choice form. No report is generated
    ''' until that form calls VerificaImpressao.
    ''' </summary>
    Private Sub ImprimeMapa014e()
        Dim server As New InovarProfissionalDAL.DAL.TurmaWebService
        Me.Cursor = Cursors.WaitCursor

        _IDTurmaActual = SessionHelper.GetFromSession.ReportProfissional.FKTurma_ParaPautasP014

        Dim IDTurma_1Ano As Integer = 0
        Dim IDTurma_2Ano As Integer = 0
        Dim IDTurma_3Ano As Integer = 0

        If _IDTurmaActual > 0 Then
            ' The returned list is read by position: index 0, 1 and 2 are taken as the first-,
            ' second- and third-year class ids.
            Dim lstTurmasCurso = ServicoTurma.DaLista3TurmasCurso(_IDTurmaActual, _IDDaEscola)
            IDTurma_1Ano = lstTurmasCurso.Item(0)
            IDTurma_2Ano = lstTurmasCurso.Item(1)
            IDTurma_3Ano = lstTurmasCurso.Item(2)
        End If

        Dim anoTurma As Integer
        anoTurma = ServicoTurma.DaAnoDaTurmas(_IDTurmaActual)

        ' Later years are ignored for a class that has not reached them. For example, a year-10
        ' class keeps only its first-year id, and a year-11 class drops the third-year id.
        Select Case anoTurma
            Case 10 : IDTurma_2Ano = 0 : IDTurma_3Ano = 0
            Case 11 : IDTurma_3Ano = 0
        End Select

        ' With no class ids left, an error text is stored and the method returns before any dialog
        ' or background task starts.
        If IDTurma_1Ano = 0 And IDTurma_2Ano = 0 And IDTurma_3Ano = 0 Then
            Me.Cursor = Cursors.Default
            _ErroBarraProgresso = "Não existem dados para este intervalo de datas."
            Return
        End If

        GetListaDisciplinas(IDTurma_1Ano, IDTurma_2Ano, IDTurma_3Ano)

        Me.Cursor = Cursors.Default

        Dim escolha As New JEscolherDadosP014e

        ' The form receives this callback and invokes it with its four choices when the user
        ' confirms.
        escolha.PodeImprimir = New System.Action(Of Boolean, Boolean, Boolean, Boolean)(AddressOf VerificaImpressao)
        escolha.PopulateForm(_LimiteAssiduidade)

        escolha.ShowDialog()
    End Sub

    ''' <summary>
    ''' Receives the dialog's choices and picks a generator. A complete record runs the unfiltered
    ''' sheet; otherwise the attendance-filtered sheet runs, and Menos90 decides whether it lists
    ''' students below or at/above the limit.
    ''' </summary>
    Private Sub VerificaImpressao(RegistoCompleto As Boolean, Menos90 As Boolean, Mais90 As Boolean, ApenasSituacaoX As Boolean)
        Dim IncluirAlunosNaoAvaliados As Boolean = True

        _Menos90Perc = Menos90
        _ApenasSituacaoX = ApenasSituacaoX

        ' IncluirAlunosNaoAvaliados is fixed at True, so this test is simply whether
        ' RegistoCompleto was ticked.
        If IncluirAlunosNaoAvaliados = RegistoCompleto Then ''nova modificacao 14
            ' Both branches run in the background and call MostraResultado when
            ' SetAsyncTaskAsFinished is reached.
            StartAsyncTask(AddressOf GeraRelatorioRegistoNormal, AddressOf MostraResultado, 300, "", Nothing)
        Else
            StartAsyncTask(AddressOf GeraRelatorioComFiltroAssiduidade, AddressOf MostraResultado, 300, "", Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Background generator for the full sheet. It fetches module header entries and the attendance
    ''' table, then adds one or more report pages. Any exception becomes the error text shown by
    ''' MostraResultado.
    ''' </summary>
    Private Sub GeraRelatorioRegistoNormal()
        _ErroBarraProgresso = ""

        Try
            ' One "#"-separated header entry per module column. The table below is expected to
            ' have matching Campo columns in the same order, because entries and columns are later
            ' consumed in step.
            _ListaNotas = sModulo.GetListaModulosDisciplinasTurmas(_ListaDisciplinas, _ListaTFinal, _ConfigOrdemNAturalModulos, False)

            Dim dt_tmp = ServicoImpressoes.ImprimirPautaAssiduidadePeriodica(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _ConfigOrdemNAturalModulos, _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _ApenasSituacaoX, _SumariosPorHoraInicioFim, _ConfigTipoMXPortaria235, _FaltasPorAnoLetivo)

            ' With no students, no page is added. The Finally block still ends the task.
            If dt_tmp.Rows.Count = 0 Then
                Return
            End If

            ' The first two columns are not discipline data, so the rest count as
            ' discipline/module columns, named Campo3 upwards.
            Dim numero_total_Disciplinas As Integer = dt_tmp.Columns.Count - 2

            Dim totalCampos As Integer = 0

            If numero_total_Disciplinas <= 46 Then

                ' Pads the single page to exactly 48 columns. For example, 42 columns (40 data)
                ' gives totalCampos 43, and Campo43 to Campo48 are added filled with "--". Six
                ' "0##0##" header entries are added alongside so headers and columns stay aligned.
                totalCampos = numero_total_Disciplinas + 3

                While totalCampos <= 48

                    dt_tmp.Columns.Add("Campo" & totalCampos, GetType(String))
                    dt_tmp.AcceptChanges()
                    For Each w As DataRow In dt_tmp.Rows
                        w("Campo" & totalCampos) = "--"
                        w.AcceptChanges()
                    Next

                    totalCampos += 1
                    _ListaNotas.Add("0##0##")
                End While

                ImprimePautaAssiduidadePeriodica(dt_tmp, _ListaNotas, _IDTurmaActual, ServicoTurma.DaNomeDaTurma(_IDTurmaActual, _AnoCurricular123), "Pauta de Assiduidade (valores em %)")
            Else 'dividir pauta P14 em paginas->A4Horizontal maximo de disciplinas = 46
                ' Number of 46-column pages, e.g. 100 data columns give Ceiling(100/46) = 3 pages.
                Dim num_ciclos As Integer = Utils.CInteger(Math.Ceiling(numero_total_Disciplinas / 46))
                ' Start column index of each page's slice. Only six keys exist, so at most six
                ' pages are produced.
                Dim intervalos As New Dictionary(Of Integer, Integer)
                intervalos.Add(1, 3)
                intervalos.Add(2, 49)
                intervalos.Add(3, 95)
                intervalos.Add(4, 141)
                intervalos.Add(5, 187)
                intervalos.Add(6, 233)

                For Each item In intervalos.Keys
                    If item <= num_ciclos Then 'evitar executar ciclos que vao estar vazios
                        ' Each page works on its own copy so that removing columns does not affect
                        ' the slices for later pages.
                        Dim dt_new = dt_tmp.Copy()
                        Dim ListaNotas As New List(Of String)
                        For ciclo_remover = 3 To 2 + numero_total_Disciplinas 'vamos remover todas as colunas a mais que temos
                            ' Keeps the Campo columns from the page's start index through start +
                            ' 46 and drops the others outside that range.
                            If ciclo_remover < intervalos(item) Or ciclo_remover > (intervalos(item) + 46) Then
                                dt_new.Columns.Remove("Campo" & ciclo_remover)
                            End If
                        Next
                        dt_new.AcceptChanges()
                        'colocar uma Disc em cada Pagina 3,49,95,141...
                        If totalCampos <> 1 Then
                            ' Renumbers the remaining columns from index 2 so the slice again
                            ' begins at Campo3. For example, on page 2 the column formerly named
                            ' Campo49 becomes Campo3, matching the report's fixed field names.
                            For ciclo_renomear_desmultiplo_de_46 = 2 To dt_new.Columns.Count - 1 Step 1 'temos que alterar o nome das colunas a menos
                                dt_new.Columns(ciclo_renomear_desmultiplo_de_46).ColumnName = "Campo" & ciclo_renomear_desmultiplo_de_46 + 1
                            Next
                            dt_new.AcceptChanges()
                        End If

                        'Depois adicionamos um numero de "evitar erros" colunas ate que todas as linhas tenham o mesmo numero de colunas
                        For ciclo_novo_campo = dt_new.Columns.Count + 1 To 48 Step 1
                            ' Pads a short final page up to Campo48 with "--" so every page has
                            ' the same column layout.
                            dt_new.Columns.Add("Campo" & ciclo_novo_campo, GetType(String))
                            dt_new.AcceptChanges()

                            For Each w As DataRow In dt_new.Rows
                                w("Campo" & ciclo_novo_campo) = "--"
                                w.AcceptChanges()
                            Next
                        Next

                        ' Moves the next 46 header entries from the shared list into this page's
                        ' list, so the following page starts where this one stopped. When the
                        ' shared list runs out, the failing index access is caught and a "0##0##"
                        ' placeholder is used instead.
                        For i = 0 To 45
                            Try
                                ListaNotas.Add(_ListaNotas(0))
                                _ListaNotas.RemoveAt(0)
                            Catch ex As Exception
                                ListaNotas.Add("0##0##")
                            End Try
                        Next

                        ImprimePautaAssiduidadePeriodica(dt_new, ListaNotas, _IDTurmaActual, ServicoTurma.DaNomeDaTurma(_IDTurmaActual, _AnoCurricular123), "Pauta de Assiduidade (valores em %)")
                    End If
                Next
            End If
        Catch ex As Exception
            ' The full exception text becomes the message shown to the user instead of a report.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success, empty result and failure alike, so the completion callback is
            ' always triggered.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the full sheet, except that the module list is requested with its flag set to
    ''' True. The table comes from the filtered query using the attendance limit and the below/above
    ''' choice, and the title states the direction.
    ''' </summary>
    Private Sub GeraRelatorioComFiltroAssiduidade()
        _ErroBarraProgresso = ""

        Try
            Dim tituloRelatorio As String = ""

            ' Builds the title from the limit. For example, with a limit of 90 and Menos90 ticked,
            ' it reads "Alunos sem Avaliação com Assiduidade < 90 % (valores em %)".
            If _Menos90Perc = True Then
                tituloRelatorio = "Alunos sem Avaliação com Assiduidade < " & _LimiteAssiduidade & " % (valores em %)"
            Else
                tituloRelatorio = "Alunos sem Avaliação com Assiduidade >= " & _LimiteAssiduidade & " % (valores em %)"
            End If

            _ListaNotas = sModulo.GetListaModulosDisciplinasTurmas(_ListaDisciplinas, _ListaTFinal, _ConfigOrdemNAturalModulos, True)

            Dim dt_tmp = ServicoImpressoes.ImprimirPautaAssiduidadePeriodicaComFiltro(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _ConfigOrdemNAturalModulos, _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _LimiteAssiduidade, _Menos90Perc, _SumariosPorHoraInicioFim, _ConfigTipoMXPortaria235, _FaltasPorAnoLetivo)

            If dt_tmp.Rows.Count = 0 Then
                Return
            End If

            Dim numero_total_Disciplinas As Integer = dt_tmp.Columns.Count - 2

            Dim totalCampos As Integer = 0
            If numero_total_Disciplinas <= 46 Then
                totalCampos = numero_total_Disciplinas + 3

                ' Same padding to 48 columns as the full sheet, adding a placeholder header entry
                ' for each padded column.
                While totalCampos <= 48
                    dt_tmp.Columns.Add("Campo" & totalCampos, GetType(String))
                    dt_tmp.AcceptChanges()
                    For Each w As DataRow In dt_tmp.Rows
                        w("Campo" & totalCampos) = "--"
                        w.AcceptChanges()
                    Next

                    totalCampos += 1
                    _ListaNotas.Add("0##0##")
                End While

                ImprimePautaAssiduidadePeriodica(
                                        dt_tmp,
                                        _ListaNotas,
                                        _IDTurmaActual,
                                        ServicoTurma.DaNomeDaTurma(_IDTurmaActual, _AnoCurricular123),
                                        tituloRelatorio
                                    )
            Else 'dividir pauta P14 em paginas->A4Horizontal maximo de disciplinas = 46
                Dim num_ciclos As Integer = Utils.CInteger(Math.Ceiling(numero_total_Disciplinas / 46))
                Dim intervalos As New Dictionary(Of Integer, Integer)
                intervalos.Add(1, 3)
                intervalos.Add(2, 49)
                intervalos.Add(3, 95)
                intervalos.Add(4, 141)
                intervalos.Add(5, 187)
                intervalos.Add(6, 233)

                For Each item In intervalos.Keys
                    If item <= num_ciclos Then 'evitar executar ciclos que vao estar vazios
                        ' Pagination below repeats the full sheet's rules: slice from the page's
                        ' start column, renumber from Campo3, pad to Campo48, and take the next 46
                        ' header entries.
                        Dim dt_new = dt_tmp.Copy()
                        Dim ListaNotas As New List(Of String)
                        For ciclo_remover = 3 To 2 + numero_total_Disciplinas 'vamos remover todas as colunas a mais que temos
                            If ciclo_remover < intervalos(item) Or ciclo_remover > (intervalos(item) + 46) Then
                                dt_new.Columns.Remove("Campo" & ciclo_remover)
                            End If
                        Next
                        dt_new.AcceptChanges()
                        'colocar uma Disc em cada Pagina 3,49,95,141...
                        If totalCampos <> 1 Then
                            For ciclo_renomear_desmultiplo_de_46 = 2 To dt_new.Columns.Count - 1 Step 1 'temos que alterar o nome das colunas a menos
                                dt_new.Columns(ciclo_renomear_desmultiplo_de_46).ColumnName = "Campo" & ciclo_renomear_desmultiplo_de_46 + 1
                            Next
                            dt_new.AcceptChanges()
                        End If
                        'Depois adicionamos um numero de "evitar erros" colunas ate que todas as linhas tenham o mesmo numero de colunas

                        For ciclo_novo_campo = dt_new.Columns.Count + 1 To 48 Step 1
                            dt_new.Columns.Add("Campo" & ciclo_novo_campo, GetType(String))
                            dt_new.AcceptChanges()

                            For Each w As DataRow In dt_new.Rows
                                w("Campo" & ciclo_novo_campo) = "--"
                                w.AcceptChanges()
                            Next
                        Next

                        For i = 0 To 45
                            Try
                                ListaNotas.Add(_ListaNotas(0))
                                _ListaNotas.RemoveAt(0)
                            Catch ex As Exception
                                ListaNotas.Add("0##0##")
                            End Try
                        Next

                        ImprimePautaAssiduidadePeriodica(dt_new, ListaNotas, _IDTurmaActual, ServicoTurma.DaNomeDaTurma(_IDTurmaActual, _AnoCurricular123), tituloRelatorio)
                    End If
                Next
            End If
        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Completion callback for both generators. Any non-blank error is shown and nothing is
    ''' published. Otherwise the pages added so far are published and the resulting bytes are kept
    ''' for the PDF property.
    ''' </summary>
    Private Sub MostraResultado()
        If Microsoft.VisualBasic.Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)

            Return
        End If

        Me.Cursor = Cursors.WaitCursor

        ' _ImpEmWord selects both the content type and the file extension, Word (.docx) or PDF
        ' (.pdf). The short report name is used as the file name.
        _pdf = PublishWithFileName(_send, If(_ImpEmWord = True, DownloadContentType.WORD, DownloadContentType.PDF), If(_ImpEmWord = True, ".docx", ".pdf"), NomeReduzidoRelatorio, False)

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Parameterless overload used when no send choice is given; it publishes with send = True.
    ''' </summary>
    Public Sub Print()
        Print(True)
    End Sub

#Region "SharedPrint"
    ''' <summary>
    ''' Bytes of the last published document; they stay Nothing until MostraResultado publishes.
    ''' </summary>
    Private _pdf() As Byte

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim sModulo As New InovarProfissionalDAL.DAL.ModuloService
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesServiceNew
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim sAnoLet As New InovarProfissionalDAL.DAL.AnoLectivoService
    Dim _ListaDisciplinas As New List(Of String)
    ''' <summary>
    ''' Shared between the generators and pagination: it is replaced per run, padded with
    ''' placeholders, and consumed from the front page by page.
    ''' </summary>
    Dim _ListaNotas As New List(Of String)
    ''' <summary>
    ''' Class ids in first-, second-, third-year order, filled by GetListaDisciplinas and passed to
    ''' every data query.
    ''' </summary>
    Dim _ListaTFinal As New List(Of Integer)
    Dim _IDTurmaActual As Integer = 0
    Dim _TodosAlunos As Boolean = False
    Dim _LFaltas As New List(Of Integer)
    Dim _JuntarFDcomFJ As Boolean = False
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
    Dim _Menos90Perc As Boolean = False
    Dim _LimiteAssiduidade As Double = 0.0
    Dim _ApenasSituacaoX As Boolean = False
    Dim _AnoCurricular123 As Boolean = False
    Dim _SumariosPorHoraInicioFim As Boolean = False
    Dim _ConfigTipoMXPortaria235 As InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235
    Dim _FaltasPorAnoLetivo As Boolean = False

    ''' <summary>
    ''' Empty means success. The generators clear it at the start and fill it with exception text,
    ''' and ImprimeMapa014e fills it when there are no classes.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Builds one P14 report page from a prepared table and its header entries, and adds it to this
    ''' button's pending output.
    ''' </summary>
    Private Sub ImprimePautaAssiduidadePeriodica(ByVal DT As DataTable, ByVal ListaNotas As List(Of String), ByVal IDTurma As Integer, ByVal NomeTurma As String, ByVal Titulo As String)
        Dim uService As New InovarServices.GLOBAL_.UtilService
        Dim AnoIF As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        'Mod. P014
        Dim Report As New Relatorios.Profissional.P14.Construtor

        Report.NomeEscola = _EscolaNomeEscolaImpressao
        Report.NomeCurso = NomeCurso
        Report.AnoInicioFim = AnoIF
        Report.TituloRelatorio = Titulo
        Report.NomeTurma = NomeTurma
        Report.AnoLetivo = _AnoLectivoTexto
        Report.Periodo = ""
        Report.LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir
        Report.CargoDireccao = _EscolaNomeCargoOrgaoGestao
        Report.NomeMod = "Mod. P014e"
        ' All pages of one run share the same header data except the title, columns and header
        ' entries passed in.
        Report.Legenda = ReportingHelper.GetLegenda_P014()

        Dim CabeData As New Dictionary(Of String, Object)

        ' Entry index i describes column Campo(i+3), so the header keys start at 3 to line up with
        ' the renumbered columns. Field 1 of the split gives the discipline and field 3 the
        ' module. A "0##0##" placeholder splits so both are empty.
        For index = 0 To ListaNotas.Count - 1
            Dim array() = Split(ListaNotas(index), "#")

            CabeData.Add("Disciplina" & index + 3, array(1))
            CabeData.Add("Modulo" & index + 3, array(3))
            ' The column is flagged as an absence column when the entry contains one of the
            ' "#Flts#", "#FJ#" or "#FI#" markers.
            CabeData.Add("ComFaltaNota" & index + 3, ListaNotas(index).Contains("#Flts#") OrElse ListaNotas(index).Contains("#FJ#") OrElse ListaNotas(index).Contains("#FI#"))
        Next

        Dim Cabe = New P14.Cabecalho

        ' Copies the built dictionary onto a P14.Cabecalho instance, which is then handed to the
        ' report with the table.
        uService.SetValuesOfDictionaryTo(CabeData, Cabe)

        Dim reportT = New Relatorios.Profissional.P14(Report, TipoRelatorio.Modificacao014i, False)
        reportT.SetToReport(DT, Cabe)

        ' Pages accumulate across calls, so a six-page split adds six pages before MostraResultado
        ' publishes them together.
        Me.AddPage(reportT, If(_ImpEmWord = True, DownloadContentType.WORD, DownloadContentType.PDF), False)
    End Sub


#End Region
End Class
