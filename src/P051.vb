' Builds the P051 synthesis report for vocational classes, one page per student, as a PDF or Word
' file. In the interactive path, Print checks the session and opens a choice dialog. The dialog's
' callback Xpto copies the chosen options into instance fields and works out the date range. It
' then starts ImprimirMapa051 in the background, which calls ImprimeSinteses once per chosen
' student; MostrarPDFGerado publishes the result when the task ends. Print_EmailComunicacoes fills
' the same fields from its arguments, renders one student synchronously and returns the bytes.
' ImprimeSinteses reads nearly all of its settings from these shared fields, so they must be set
' before it runs.
Imports InovarServices
Imports InovarProfissionalDAL.DAL
Imports MembershipRolesProfiles.RGPD
Imports InovarServices.Semestres
Imports InovarDal.IdentOrmModel
Imports Relatorios.Profissional
Imports Relatorios.Profissional.ParametroAvaliacao
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico
Imports InovarServices.Profissional
Imports InovarServices.GLOBAL_.Profissional
Imports InovarMais.Core.Web.Extensions.UI
Imports Gizmox.WebGUI.Forms
''' <summary>
''' Report button for the vocational track; the IAmReportButton members describe the button and
''' expose the last generated file.
''' </summary>
Public Class P051
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton, IHaveDadosSensiveis
    ''' <summary>
    ''' ButtonText is resolved by the school service from the menu name, with the button code P051
    ''' passed for the last two arguments. The parameterless Print is registered as the click
    ''' action.
    ''' </summary>
    Sub New(nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P051"
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Ficha de informação"
        SetActionToPrintClick(AddressOf Print)
    End Sub
    ''' <summary>
    ''' Passed to PublishWithFileName. It starts as True, takes the value given to Print, and
    ''' Print_EmailComunicacoes forces it to False.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Dim sh = SessionHelper.GetFromSession
        ' Users flagged E_INOVAR get no dialog and no report; the call simply returns.
        If sh.User.E_INOVAR Then Return
        _IDTurma = sh.Report.FK_Turma
        ' The period start dates read below and in Xpto depend on this setup, so without it the
        ' user is warned and nothing opens.
        If Not sh.AnoLectivoProfissional.IsInicioTermoPeriodosDefinido Then
            MyMsg.W("Não foi definido o início/termo dos períodos da turma.", "Impressões")
            Exit Sub
        End If
        ' Default start of the report range is the first-period start; Xpto may replace it with
        ' the start of the course path.
        DataInicio = sh.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        Dim escolherDados = New JEscolherDadosSinteses With {.mostraMoradaEE = True}
        ' The dialog is filled for the class and student currently selected in the session report
        ' state.
        escolherDados.PopulateForm(False, True, True, sh.Report.FK_Turma, sh.Report.FK_Aluno, "Incluir FCT e PAP")
        ' Printing only happens if the dialog invokes this callback with the user's choices.
        escolherDados.PodeImprimir = AddressOf Xpto
        escolherDados.ShowDialog()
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
    ''' <summary>
    ''' Every ReportDataNeeded value starts as False and only Turma is then switched on, so the
    ''' caller needs just a single class. The Turmas line keeps its False value.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim myNum As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each enm As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                myNum(enm) = False
            Next
            myNum(ReportDataNeeded.Turma) = True
            myNum(ReportDataNeeded.Turmas) = False
            Return myNum
        End Get
    End Property
    ''' <summary>
    ''' The button is offered only for the vocational teaching level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    ''' <summary>
    ''' Holds the bytes of the last published file. It stays Nothing until MostrarPDFGerado succeeds
    ''' or Print_EmailComunicacoes runs.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Non-interactive path that renders one student and returns the file as a stream. It needs no
    ''' dialog and no background task, and uses fixed display options instead of user choices.
    ''' </summary>
    Public Function Print_EmailComunicacoes(IDTurma As Integer, NomeTurma As String, IDMatricula As Integer, IDAluno As Integer, DataDe As Date, DataAte As Date, ListaDisc As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma), AnoLectivoPeriodoActivo As Integer, AnoLectivoTexto As String, AnoLectivoPeriodoActivoTexto As String, ValorFormulaParaMinutosTempoLectivo As Double, momento As OrganizacaoPeriodo, MostraApenasModulosComNotas As Boolean, MostraAverbamento As Boolean) As IO.Stream
        Dim sh = SessionHelper.GetFromSession
        Dim rh As SessionHelperReport = sh.Report
        Dim ah = ApplicationHelper.GetFromApplication
        ' These writes change the session's report selection, and the change persists after this
        ' call returns.
        rh.FK_Turma = IDTurma
        rh.Nome_Turma = NomeTurma
        rh.FK_Matricula = IDMatricula
        rh.FK_Aluno = IDAluno
        ' Fixed choices for this path: teacher and class-director notes, strategies and
        ' difficulties are shown; FCT/PAP, the guardian signature and Word output are not.
        _MostraObservacoesDT = True
        _MostraObservacoesDocente = True
        _MostraApenasModulosComNotas = MostraApenasModulosComNotas
        _MostraAssinaturaEE = False
        _ImpWord = False
        _UsarDatasDoInicioPercurso = False
        _MostraFCTPAP = False
        _MostraEstrategias = True
        _MostraDificuldades = True

        _IDDaEscola = ah.Escola.ID
        _AnoLectivoTexto = AnoLectivoTexto
        _AnoLectivoPeriodoActivo = AnoLectivoPeriodoActivo
        _ConfigOrdemNAturalModulos = ah.Config_profissional.ConfigOrdemNAturalModulos
        _ValorFormulaParaMinutosTempoLectivo = ValorFormulaParaMinutosTempoLectivo
        _AnoCurricular123 = ah.Config_profissional.AnoCurricular123
        _LogotiposRelatoriosDataTable = ah.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ah.Escola_Profissional.NomeImpressao
        _LicenciadoNosRelatorios = ah.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ah.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ah.Config_profissional.MostraLicencaNosRelatorios
        _CodigoEscolaMISI = ah.Escola_Profissional.CodigoMISI
        _MostraAverbamento = MostraAverbamento
        ' The whole-year value comes from the session, not from the arguments. It selects
        ' isOldVersion below and is passed to the momento-based data query.
        _anoLetivo = SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro
        _momento = momento
        ' Default period label, for example "2º Periodo" when AnoLectivoPeriodoActivo is 2. It is
        ' replaced by the momento designation when a momento is given.
        Dim myPeriodoActivo As String = CStr(AnoLectivoPeriodoActivo) & "º Periodo"

        ' Without a momento, the end date follows from the period number. Period 1 ends the day
        ' before period 2 starts, period 2 the day before period 3 starts, and period 3 on 31
        ' August of the year after AnoLectivoInteiro. Any other number keeps the DataAte that was
        ' passed in.
        If ((_momento Is Nothing)) Then
            Select Case AnoLectivoPeriodoActivo
                Case 1
                    DataAte = sh.AnoLectivoProfissional.AnoLectivoInicio2Periodo.AddDays(-1)
                Case 2
                    DataAte = sh.AnoLectivoProfissional.AnoLectivoInicio3Periodo.AddDays(-1)
                Case 3
                    DataAte = (New Date(sh.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31)).Date
            End Select
            _AnoLectivoPeriodoActivo = AnoLectivoPeriodoActivo
        Else
            myPeriodoActivo = momento.Designacao
            ' With a momento, the end date is the second item of the tuple returned by the
            ' evaluation-moments helper.
            DataAte = MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(momento, IDTurma, AppItem.Profissional).Item2
        End If

        _AnoLectivoPeriodoActivoTexto = myPeriodoActivo
        Dim isOldVersion As Boolean
        ' Passed as ImprimeSinteses' MostraAvalQualitativa argument, so the qualitative evaluation
        ' block appears only for years before 2021.
        isOldVersion = _anoLetivo < 2021
        ' Domains and parameters, domain grades and the global evaluation are all requested here,
        ' with course and year ids of 0.
        ImprimeSinteses(IDTurma, NomeTurma, IDAluno, IDMatricula, DataDe, DataAte, False, False, False, isOldVersion, ListaDisc, True, 0, 0, True, True)
        ' Publishing here runs with send off; the caller gets the bytes through the returned
        ' stream.
        _send = False
        Dim pdto As New PrePrintDTO With {.Formato = DownloadContentType.PdfFile, .Extensao = ".pdf"}
        ' If ImprimeSinteses found no synthesis rows it added no page, so what is published
        ' depends only on pages added earlier.
        _pdf = PublishWithFileName(_send, pdto, "Sinteses.pdf")
        Return New IO.MemoryStream(_pdf)
    End Function

    ''' <summary>
    ''' Overload used as the button's click action; it always prints with send enabled.
    ''' </summary>
    Public Sub Print()
        Print(True)
    End Sub

    ''' <summary>
    ''' Dialog callback: it copies the user's choices into fields, computes DataFim and the period
    ''' label, then hands the per-student rendering to a background task.
    ''' </summary>
    Private Sub Xpto(dto As InovarServices.Profissional.P051.DadosSinteses)
        Dim sh = SessionHelper.GetFromSession
        Dim ah = ApplicationHelper.GetFromApplication
        _IDTurma = sh.Report.FK_Turma

        Dim myPeriodoActivo As String = CStr(dto.Periodo) & "º Periodo"
        _anoLetivo = sh.AnoLectivoProfissional.AnoLectivoInteiro
        _momento = dto.Momento
        _ListaA = dto.ListaAlunos
        _MostraAverbamento = dto.MostraAverbamento
        ' Same end-date rule as in Print_EmailComunicacoes, but the result is stored in the
        ' DataFim field that the background task reads.
        If ((_momento Is Nothing)) Then
            Select Case dto.Periodo
                Case 1
                    DataFim = sh.AnoLectivoProfissional.AnoLectivoInicio2Periodo.AddDays(-1)
                Case 2
                    DataFim = sh.AnoLectivoProfissional.AnoLectivoInicio3Periodo.AddDays(-1)
                Case 3
                    DataFim = (New Date(sh.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31)).Date
            End Select
            _AnoLectivoPeriodoActivo = dto.Periodo
        Else
            myPeriodoActivo = dto.Momento.Designacao
            DataFim = MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(dto.Momento, _IDTurma, AppItem.Profissional).Item2
        End If

        _IDDaEscola = ah.Escola.ID

        ' When the course path start is wanted, the start date is taken from the first period of
        ' the school year of the first class returned for the course.
        If dto.UsarDatasDoInicioPercurso Then
            Dim lista = ServicoTurma.DaLista3TurmasCurso(_IDTurma, _IDDaEscola)
            Dim AnoLetivoID As Integer = (New TurmaWebService).GetAnoLetivoTurma(lista(0))
            Dim listaDatas = (New InovarProfissionalDAL.DAL.AnoLectivoService).GetDatasPeriodos(AnoLetivoID)
            ' Comparing with Nothing tests against the default Date. When that first date is
            ' unset, DataInicio keeps the first-period start set by Print.
            If listaDatas(0) <> Nothing Then
                DataInicio = listaDatas(0)
            End If
        End If
        _ValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
        ' The class name shown on each page is built from the session's class name, the vocational
        ' year name and the curricular-year setting.
        _NomeTurma = RelatoriosHelper.GetNomeTurma(_IDTurma, sh.Report.Nome_Turma, sh.ReportProfissional.NomeAnoDoProfissional, ah.Config_profissional.AnoCurricular123)
        _ConfigOrdemNAturalModulos = ah.Config_profissional.ConfigOrdemNAturalModulos
        _LogotiposRelatoriosDataTable = ah.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ah.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sh.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = myPeriodoActivo
        _LicenciadoNosRelatorios = ah.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ah.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ah.Config_profissional.MostraLicencaNosRelatorios

        _MostraObservacoesDT = dto.MostraObsDT
        _MostraObservacoesDocente = dto.MostraObsDocente

        _MostraApenasModulosComNotas = dto.ApenasModulosComNotas

        _MostraAssinaturaEE = dto.MostraAssinaturaEE
        _ImpWord = dto.ImpWord
        _AnoCurricular123 = ah.Config_profissional.AnoCurricular123
        _UsarDatasDoInicioPercurso = dto.UsarDatasDoInicioPercurso
        _MostraFCTPAP = dto.MostraFCTPAP
        _MostraDificuldades = dto.MostraDificuldades
        _MostraEstrategias = dto.MostraEstrategias

        ' Kept for the RGPD access log written in SaveRGPD.
        _IP = General.GetCallerIP(Me)
        _TodasDisciplinas = dto.TodasDisciplinas
        _CodigoEscolaMISI = ah.Escola_Profissional.CodigoMISI
        ' Schools whose NIF is in this list get a different signature title. Otherwise the field
        ' keeps its initial class-director title, and nothing here resets it.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(ah.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a),"
        End If
        ' These five options travel to the background task as its argument rather than through
        ' fields.
        Dim opt = New InovarServices.Profissional.P051.OpcoesImpressao With
            {.MostraMoradaEE = dto.MostraMoradaEE,
            .MostraAvalQualitativa = dto.MostraAvaliacaoQualit,
            .MostraDominiosParametros = dto.MostraDominio,
            .MostraNotaDominio = dto.MostraNotaDominio,
            .MostraAvaliacaoGlobal = dto.MostraAvaliacaoGlobal
                }
        ' ImprimirMapa051 runs in the background with opt, and MostrarPDFGerado is the completion
        ' callback that publishes the result or reports the error.
        StartAsyncTask(AddressOf ImprimirMapa051, opt, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' Background body: it loads the subject list once, optionally logs guardian data access, then
    ''' adds one page per chosen student. Exceptions are stored as text instead of being raised.
    ''' </summary>
    Private Sub ImprimirMapa051(opcoes As InovarServices.Profissional.P051.OpcoesImpressao)
        ' Clears any error left from an earlier run, so MostrarPDFGerado reacts only to this run.
        _ErroBarraProgresso = ""
        Try
            ' Replaces the ListaDisc field: with TodasDisciplinas the list includes subjects from
            ' earlier years, otherwise only the class's current subjects.
            If _TodasDisciplinas Then
                ListaDisc = ServicoTurma.DaListaDisciplinasTurmaComAnosAnteriores(_IDTurma, _ValorFormulaParaMinutosTempoLectivo)
            Else
                ListaDisc = ServicoTurma.DaListaDisciplinasTurma(_IDTurma, _ValorFormulaParaMinutosTempoLectivo, False)
            End If


            ' Guardian addresses are personal data, so each distinct enrolment's guardian is
            ' looked up and the access is logged before any page shows them.
            If opcoes.MostraMoradaEE Then
                Dim listfkmat As List(Of Integer)
                listfkmat = _ListaA.Select(Function(x) x.IDMatricula).Distinct.ToList
                If (listfkmat.Count > 0) Then
                    SaveRGPD(ServicoMatricula.GetPKEncarregadoEducacao(listfkmat))
                End If
            End If
            ' The course and year ids stay 0 unless domains and parameters are requested. In that
            ' case both come from the class's year and name data.
            Dim idCurso As Integer = 0
            Dim idAno As Integer = 0

            If opcoes.MostraDominiosParametros Then
                Dim dtoAnosNome = ProfisionalService.GetDadosAnosNomeEscolarTurma(_IDTurma, 0, True)
                idCurso = dtoAnosNome.IdCurso
                idAno = dtoAnosNome.IdAno
            End If

            ' Students whose synthesis query returns no rows add no page, so the file can contain
            ' fewer pages than students.
            For Each item In _ListaA
                ImprimeSinteses(_IDTurma, _NomeTurma, item.FK_Aluno, item.IDMatricula, DataInicio, DataFim, True, False,
                                opcoes.MostraMoradaEE, opcoes.MostraAvalQualitativa, ListaDisc,
                                opcoes.MostraDominiosParametros, idCurso, idAno, opcoes.MostraNotaDominio, opcoes.MostraAvaliacaoGlobal)
            Next

        Catch ex As Exception
            ' The full exception text is kept; MostrarPDFGerado shows it instead of publishing.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success and on error, so the completion callback is always reached.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Renders one student. It fetches synthesis rows, parameters and notes, fills the header and
    ''' display configuration, and appends one page to the pending output. It reads most of its
    ''' settings from fields set by Xpto or Print_EmailComunicacoes.
    ''' </summary>
    Private Sub ImprimeSinteses(
                   IDTurma As Integer,
                   NomeTurma As String,
                   IDAluno As Integer,
                   IDMatricula As Integer,
                   DataInicio As Date,
                   DataFim As Date,
                   Todos As Boolean,
                   Mapa051b As Boolean,
                   MostraEE As Boolean,
                   MostraAvalQualitativa As Boolean,
                   ListaDisc As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma),
                   mostraDominiosParametros As Boolean,
                   idCurso As Integer,
                   idAno As Integer,
                   mostraNotaDominio As Boolean,
                   mostraAvaliacaoGlobal As Boolean)
        ' Every exit path restores the default cursor, including the early returns on empty data.
        Cursor = Cursors.WaitCursor
        Dim dtSinteses As DataTable
        Dim dtParams As DataTable
        Dim Observacoes As String = ""
        ' A set momento selects the momento-based query, which also receives the momento and the
        ' school year. Otherwise the period-number query is used. Both receive the inverse of
        ' _UsarDatasDoInicioPercurso.
        If Not (_momento Is Nothing) Then
            Dim dados As InovarServices.SemestresProfissional.P051.P051_Dados
            dados = InovarServices.SemestresProfissional.P051.GetDados(IDTurma, _IDDaEscola, IDAluno, IDMatricula, DataInicio, DataFim,
                                   _ConfigOrdemNAturalModulos, Not _UsarDatasDoInicioPercurso, ListaDisc,
                                   _ValorFormulaParaMinutosTempoLectivo, _MostraApenasModulosComNotas, _AnoCurricular123, _MostraObservacoesDocente, _MostraFCTPAP, _MostraEstrategias, _MostraDificuldades, _momento, _anoLetivo, _CodigoEscolaMISI, mostraDominiosParametros, idAno)
            dtSinteses = dados.Sinteses
            ' With no synthesis rows there is nothing to print for this student, so no page is
            ' added.
            If dtSinteses.Rows.Count = 0 Then Cursor = Cursors.Default : Exit Sub
            dtParams = dados.Parametros
            Observacoes = dados.Observacoes
        Else
            Dim dados = (New InovarServices.Profissional.P051).GetDados(IDTurma, _IDDaEscola, IDAluno, IDMatricula, _AnoLectivoPeriodoActivo, DataInicio, DataFim,
                                   _ConfigOrdemNAturalModulos, Not _UsarDatasDoInicioPercurso, ListaDisc,
                                   _ValorFormulaParaMinutosTempoLectivo, _MostraApenasModulosComNotas, _AnoCurricular123, _MostraObservacoesDocente, _MostraFCTPAP, _MostraEstrategias, _MostraDificuldades, _CodigoEscolaMISI, mostraDominiosParametros, idAno)
            dtSinteses = dados.Sinteses
            If dtSinteses.Rows.Count = 0 Then Cursor = Cursors.Default : Exit Sub
            dtParams = dados.Parametros
            Observacoes = dados.Observacoes
        End If


        Dim NomeDT As String = RelatoriosHelper.GetNomeDiretorTurma(IDTurma)
        Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        Dim MyCabecalho = New Relatorios.Profissional.P51.Construtor
        Dim MyConfig = New Relatorios.Profissional.P51.Configuracao

        MyCabecalho.NomeCurso = NomeCurso
        MyCabecalho.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        ' Uses positions 1, 2, 4, 5 and 6 of the guardian data list. The postal line is built as
        ' "A-B C" from positions 4, 5 and 6. An empty list leaves all three header values blank.
        If MostraEE Then
            Dim EE As String = ""
            Dim EE_Morada As String = ""
            Dim EE_CodigoPostal As String = ""
            Dim MyMat = New Matricula(IDMatricula)
            Dim EncEducacao As List(Of String) = ServicoMatricula.DaDadosEncarregadoEducacao(MyMat.EncarregadoEducacao)
            If EncEducacao.Count <> 0 Then
                EE = EncEducacao(1)
                EE_Morada = EncEducacao(2)
                EE_CodigoPostal = EncEducacao(4) & "-" & EncEducacao(5) & " " & EncEducacao(6)
            End If
            MyCabecalho.EncEducacao = EE
            MyCabecalho.Morada = EE_Morada
            MyCabecalho.CodigoPostal = EE_CodigoPostal
        End If

        If _MostraAverbamento Then
            Dim textoAverbamento = (New UtilsMatriculaService).Get_Sigla_TextoAverbamentoAluno(IDMatricula)
            ' Only the second item of the returned pair, the averbamento text, goes on the page.
            MyCabecalho.Averbamento = textoAverbamento.Item2
        End If
        MyCabecalho.Turma = NomeTurma
        MyCabecalho.AnoLetivoCorrente = _AnoLectivoTexto
        MyCabecalho.Periodo = _AnoLectivoPeriodoActivoTexto
        MyCabecalho.Observacoes = Observacoes
        MyCabecalho.DiretorTurma = NomeDT
        MyCabecalho.TituloDT = _TituloDT
        MyCabecalho.NomeMod = "Mod. P051"

        MyConfig.MostraAvalQualitativa = MostraAvalQualitativa
        MyConfig.MostraObservacoes = _MostraObservacoesDT
        MyConfig.MostraAssinaturaEE = _MostraAssinaturaEE

        MyConfig.MostraDificuldades = _MostraDificuldades
        MyConfig.MostraEstrategias = _MostraEstrategias

        MyConfig.MostraObservacoesDisciplina = _MostraObservacoesDocente
        MyConfig.MostraFCTPAP = _MostraFCTPAP
        MyConfig.MostraAverbamento = _MostraAverbamento
        If _MostraFCTPAP Then
            Dim NotaPAP = CStr(New InovarProfissionalDAL.DAL.HabilitacaoService().DaNotaPAPAlunoTurma(IDAluno, IDTurma))
            ' A PAP grade of 0 is shown as blank.
            MyCabecalho.NotaPAP = If(NotaPAP = "0", "", NotaPAP)
        End If

        ' The two branches differ only in P51a, which ends up equal to MostraEE; the other three
        ' flags are always False.
        If MostraEE Then
            MyConfig.P51_ComCondicaoDestinatario = False
            MyConfig.P51a = True
            MyConfig.P51b = False
            MyConfig.P51d = False
        Else
            MyConfig.P51_ComCondicaoDestinatario = False
            MyConfig.P51a = False
            MyConfig.P51b = False
            MyConfig.P51d = False
        End If
        MyConfig.MostraDominio = mostraDominiosParametros
        MyConfig.MostraNotaDominio = mostraNotaDominio
        MyConfig.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal
        Dim rel As New P51(MyCabecalho, MyConfig)
        rel.AddSourceAvaliacaoQualitativaGlobal(dtParams)
        rel.AddSource(dtSinteses)

        If MyConfig.MostraAvaliacaoGlobal Then
            ' The global evaluation is keyed by the momento Id when a momento is set, otherwise by
            ' the period number; for example, period 2 with no momento passes 2.
            Dim idmo As Integer = If((Not _momento Is Nothing), _momento.Id, _AnoLectivoPeriodoActivo)
            rel.AddSourceToAvaliacaoGlobal((New InovarServices.Profissional.P051).GetAvaliacaoGlobal(IDMatricula,
                                                      IDTurma,
                                                     idAno,
                                                     idCurso,
                                                     False,
                                                     idmo
                                                     ))
        End If

        ' The page is added in Word or PDF format according to the Word choice. Publishing happens
        ' later, in MostrarPDFGerado or Print_EmailComunicacoes.
        AddPage(rel, If(_ImpWord, DownloadContentType.WordFile, DownloadContentType.PdfFile), False)
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Completion callback of the background task. A non-blank error is shown and nothing is
    ''' published, so _pdf keeps its previous value.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' The file name comes from NomeReduzidoRelatorio, with the .docx or .pdf extension
            ' matching the format used for the pages.
            _pdf = Me.PublishWithFileName(_send, If(_ImpWord, DownloadContentType.WordFile, DownloadContentType.PdfFile), If(_ImpWord, ".docx", ".pdf"), NomeReduzidoRelatorio, False)
        End If
    End Sub


    ''' <summary>
    ''' Writes one RGPD log entry covering every listed guardian for the address and postal-code
    ''' fields. The entry carries the caller IP, the report name and tooltip, and the session user.
    ''' An empty list writes nothing.
    ''' </summary>
    Private Sub SaveRGPD(LFKEE As List(Of Integer))
        If LFKEE.Count = 0 Then Exit Sub
        Dim listCampos As List(Of String) = {"Morada EE", "Código Postal EE"}.ToList
        Dim list As List(Of RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)
        Dim logs As New List(Of RGPD_Log)
        Dim descricao As String = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio
        logs.Add(RGPD_Helper.BuildLog(_IP, descricao, list, listCampos, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession().User)))
        If (logs.Any) Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(logs)
        End If
    End Sub

    ''' <summary>
    ''' Shared helper that returns the class director's name for a class without creating a button.
    ''' </summary>
    Public Shared Function GetNomeDiretorTurma(idTurma As Integer) As String
        Return RelatoriosHelper.GetNomeDiretorTurma(idTurma)
    End Function

#Region " Variáveis "
    ''' <summary>
    ''' Data services created for each button instance and used throughout the report build.
    ''' </summary>
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService()
    Private ServicoCurso As New CursoService()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService()
    Private ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService()
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService()
    ''' <summary>
    ''' Subject list given to the data queries. ImprimirMapa051 replaces it, while
    ''' Print_EmailComunicacoes passes its own list as an argument.
    ''' </summary>
    Private ListaDisc As New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
    ''' <summary>
    ''' Date range used by the background path. Print sets DataInicio, Xpto may replace it and sets
    ''' DataFim.
    ''' </summary>
    Private DataInicio As Date
    Private DataFim As Date
    Dim _IDTurma As Integer = 0
    Dim _ValorFormulaParaMinutosTempoLectivo As Double = 0.0
    Dim _NomeTurma As String = ""
    Dim _IDDaEscola As Integer = 0
    Dim _AnoLectivoPeriodoActivo As Integer = 0
    Dim _ConfigOrdemNAturalModulos As Boolean = False
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _AnoLectivoPeriodoActivoTexto As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _MostraObservacoesDT As Boolean = True
    Dim _MostraObservacoesDocente As Boolean = True
    Dim _MostraApenasModulosComNotas As Boolean = True
    Dim _MostraAssinaturaEE As Boolean = False
    Dim _ImpWord As Boolean = False
    ''' <summary>
    ''' Default signature title; Xpto replaces it for schools in the business-context NIF list.
    ''' </summary>
    Dim _TituloDT As String = "O(A) Diretor(a) de Turma,"
    Dim _AnoCurricular123 As Boolean = False
    Dim _UsarDatasDoInicioPercurso As Boolean = False
    Dim _MostraFCTPAP As Boolean = False
    Dim _MostraDificuldades As Boolean = True
    Dim _MostraEstrategias As Boolean = True
    Dim _IP As String = ""
    Dim _TodasDisciplinas As Boolean = False
    Dim _anoLetivo As Integer
    ''' <summary>
    ''' When Nothing, reports use the period-number queries and labels; when set, they use the
    ''' momento's queries, designation and end date.
    ''' </summary>
    Dim _momento As OrganizacaoPeriodo
    ''' <summary>
    ''' Students chosen in the dialog; ImprimirMapa051 adds one page per entry.
    ''' </summary>
    Dim _ListaA As New List(Of InovarProfissionalDAL.DALDTOs.DTOListaAlunosDirectorTurma)
    Dim _CodigoEscolaMISI As String = ""
    Dim _MostraAverbamento As Boolean = False
    ''' <summary>
    ''' Error text from the background task, checked by MostrarPDFGerado; blank means success.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
#End Region
End Class
