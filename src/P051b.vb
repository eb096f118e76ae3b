' Builds the P051b information sheet for students of a vocational class, with marks from the
' current school year only, as PDF or Word. In the interactive path, Print checks the class period
' dates and fixes the date range, then opens a dialog. The dialog's callback, Xpto, copies the
' chosen options into fields and starts ImprimirMapa051 as a background task. That task adds one
' page per selected student through ImprimeSinteses, and MostrarPDFGerado then publishes the
' result or shows the captured error. Print_EmailComunicacoes fills the same fields itself and
' renders a single student synchronously. Both paths leave the bytes in _pdf, which the PDF
' property exposes.
Imports Gizmox.WebGUI.Forms
Imports System.Collections.Generic
Imports InovarMais.Reporting.Tasks
Imports InovarAlunos.Commons
Imports InovarDal
Imports InovarProfissionalDAL.DAL
Imports Relatorios.Profissional
Imports InovarMais.Core.Web
Imports System.Data
Imports InovarServices.EnsinoBasico
Imports InovarDal.IdentOrmModel
Imports InovarServices
Imports Relatorios.Profissional.P51
Imports InovarMais.Core.Shared
Imports Microsoft.VisualBasic
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.Profissional

Public Class P051b
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton


    ''' <summary>
    ''' Passed as the first argument to PublishWithFileName. Print sets it from the caller, and the
    ''' email path forces it to False before publishing.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes from the last publish, returned by the PDF property. It stays Nothing until a publish
    ''' has run, and is not set when the background task ends with an error.
    ''' </summary>
    Private _pdf As Byte()

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService
    Private ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService

    ''' <summary>
    ''' Disciplines of the class, passed to either GetDados variant. ImprimirMapa051 reloads it on
    ''' every run, while the email path takes it from its caller.
    ''' </summary>
    Dim ListaDisc As New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
    Dim _IDTurma As Integer = 0
    Dim _ValorFormulaParaMinutosTempoLectivo As Double = 0
    Dim _NomeTurma As String = ""
    Dim _IDDaEscola As Integer = 0
    Dim _AnoLectivoPeriodoActivo As Integer = 0
    Dim _ConfigOrdemNAturalModulos As Boolean = False
    Dim _LogotiposRelatoriosDataTable As DataTable = New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _AnoLectivoPeriodoActivoTexto As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' These display flags are overwritten from the dialog DTO in Xpto, or reset to fixed values in
    ''' Print_EmailComunicacoes, before any page is built.
    ''' </summary>
    Dim _MostraObservacoesDT As Boolean = True
    Dim _MostraObservacoesDocente As Boolean = True
    Dim _MostraApenasModulosComNotas As Boolean = True
    Dim _MostraAssinaturaEE As Boolean = False
    Dim _ImpWord As Boolean = False
    ''' <summary>
    ''' Signature caption on each page. Xpto replaces it for schools whose NIF is in the
    ''' business-context list.
    ''' </summary>
    Dim _TituloDT As String = "O(A) Diretor(a) de Turma,"
    Private _AnoCurricular123 As Boolean = False
    Private _MostraDificuldades As Boolean = True
    Private _MostraEstrategias As Boolean = True
    Private _MostraFCTPAP As Boolean = True

    Private _anoLetivo As Integer
    ''' <summary>
    ''' When Nothing, the numeric period in _AnoLectivoPeriodoActivo selects the data. Otherwise
    ''' this evaluation moment drives the data source, the period caption and the global-evaluation
    ''' key.
    ''' </summary>
    Private _momento As OrganizacaoPeriodo

    ''' <summary>
    ''' Students chosen in the dialog. ImprimirMapa051 renders one page for each of them.
    ''' </summary>
    Private _ListaA As New List(Of DTOListaAlunosDirectorTurma)

    Private _CodigoEscolaMISI As String = ""

    Private _MostraAverbamento As Boolean = False

    ''' <summary>
    ''' Filled with the exception text inside the background task. When it is non-blank,
    ''' MostrarPDFGerado shows it instead of publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    ''' <summary>
    ''' Date range for the interactive path, set in Print and read by ImprimirMapa051 for every
    ''' student.
    ''' </summary>
    Private DataInicio As Date
    Private DataFim As Date


    ''' <summary>
    ''' Asks EscolaService for the button caption using the menu name, and wires the click to the
    ''' parameterless Print overload.
    ''' </summary>
    Sub New(nomeMenu As String)
        MyBase.NomeOriginalBotao = "P051b"
        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, MyBase.NomeOriginalBotao, MyBase.NomeOriginalBotao)
        Me.ButtonToolTip = "Ficha de informação (só notas do ano letivo)"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    ''' <summary>
    ''' Entry point for the interactive path. It only opens the options dialog, and the report is
    ''' produced later through the Xpto callback.
    ''' </summary>
    Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send

        Dim session = SessionHelper.GetFromSession()
        _IDTurma = session.Report.FK_Turma

        ' Without defined period start and end dates the range below cannot be built, so the run
        ' stops with a warning.
        If (Not session.AnoLectivoProfissional.IsInicioTermoPeriodosDefinido()) Then
            MyMsg.W("Não foi definido o início/termo dos períodos da turma.", "Impressões")
            Exit Sub
        End If


        DataInicio = session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
        ' The range ends on 31 August of the following calendar year, so for AnoLectivoInteiro
        ' 2023 it runs from the first-period start to 2024-08-31, covering the whole school year.
        DataFim = New Date(session.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31).Date
        _anoLetivo = session.AnoLectivoProfissional.AnoLectivoInteiro

        Dim form = New JEscolherDadosSinteses With {.mostraMoradaEE = False}
        form.PopulateForm(False, False, False, session.Report.FK_Turma, session.Report.FK_Aluno, "Incluir FCT")
        ' Xpto receives the options chosen in the dialog, and all further work starts from there.
        form.PodeImprimir = AddressOf Me.Xpto

        form.ShowDialog()
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False, and only Turma is switched on.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retorno As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each enumItem As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retorno(enumItem) = False ' Initialize everything to false
            Next

            retorno(ReportDataNeeded.Turma) = True
            retorno(ReportDataNeeded.Turmas) = False

            Return retorno
        End Get
    End Property

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Renders the sheet for one enrolment synchronously and returns it as a PDF stream. It writes
    ''' the class, enrolment and student ids into session.Report, so the session keeps them after
    ''' the call.
    ''' </summary>
    Function Print_EmailComunicacoes(
                                    IDTurma As Integer,
                                    NomeTurma As String,
                                    IDMatricula As Integer,
                                    IDAluno As Integer,
                                    DataDe As Date,
                                    DataAte As Date,
                                    ListaDisc As List(Of DTODisciplinasTurma),
                                    AnoLectivoPeriodoActivo As Integer,
                                    AnoLectivoTexto As String,
                                    AnoLectivoPeriodoActivoTexto As String,
                                    ValorFormulaParaMinutosTempoLectivo As Double,
                                    momento As OrganizacaoPeriodo,
                                    MostraAverbamento As Boolean) As System.IO.Stream

        Dim session = SessionHelper.GetFromSession()
        Dim sreport = session.Report
        Dim appHelper = ApplicationHelper.GetFromApplication()

        sreport.FK_Turma = IDTurma
        sreport.Nome_Turma = NomeTurma
        sreport.FK_Matricula = IDMatricula
        sreport.FK_Aluno = IDAluno

        ' Fixed values are set here because an earlier interactive run on this instance may have
        ' left dialog choices in these fields.
        _MostraObservacoesDT = True
        _MostraObservacoesDocente = True
        _MostraApenasModulosComNotas = True
        _MostraAssinaturaEE = False
        _ImpWord = False
        _MostraApenasModulosComNotas = True
        _MostraEstrategias = True
        _MostraDificuldades = True
        _MostraFCTPAP = True

        _IDDaEscola = appHelper.Escola.ID
        _AnoLectivoTexto = AnoLectivoTexto
        _AnoLectivoPeriodoActivo = AnoLectivoPeriodoActivo
        _ConfigOrdemNAturalModulos = appHelper.Config_profissional.ConfigOrdemNAturalModulos
        _ValorFormulaParaMinutosTempoLectivo = ValorFormulaParaMinutosTempoLectivo
        _AnoCurricular123 = appHelper.Config_profissional.AnoCurricular123
        _LogotiposRelatoriosDataTable = appHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = appHelper.Escola_Profissional.NomeImpressao
        _LicenciadoNosRelatorios = appHelper.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = appHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = appHelper.Config_profissional.MostraLicencaNosRelatorios
        _CodigoEscolaMISI = appHelper.Escola_Profissional.CodigoMISI

        _MostraAverbamento = MostraAverbamento

        Me.ListaDisc = ListaDisc

        _anoLetivo = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro

        _momento = momento

        Dim momentoDesignacao As String = AnoLectivoPeriodoActivo & "º Periodo"

        ' With no moment, DataAte becomes the day before the next period starts, or 31 August of
        ' the next calendar year for period 3. For example, if the third period starts on day N,
        ' period 2 ends on day N−1. Any other period number keeps the caller's DataAte.
        If (_momento Is Nothing) Then
            Select Case AnoLectivoPeriodoActivo
                Case 1
                    DataAte = session.AnoLectivoProfissional.AnoLectivoInicio2Periodo.AddDays(-1)
                Case 2
                    DataAte = session.AnoLectivoProfissional.AnoLectivoInicio3Periodo.AddDays(-1)
                Case 3
                    DataAte = New Date(session.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31).Date
            End Select
            _AnoLectivoPeriodoActivo = AnoLectivoPeriodoActivo
        Else
            momentoDesignacao = momento.Designacao
            ' For a moment, the end date is the second item of the tuple returned by the moments
            ' helper.
            DataAte = InovarServices.Semestres.MomentosAvaliacaoHelper.GetInicioMomentoAtivoFimProximo(momento, IDTurma, AppItem.DoProfissional).Item2
        End If

        _AnoLectivoPeriodoActivoTexto = momentoDesignacao

        ' This value is passed in the MostraAvalQualitativa position below, so qualitative
        ' evaluation appears only for school years before 2021.
        Dim mostraReferenciaAnoLetivoCorrente = _anoLetivo < 2021

        ' Domains and global evaluation are switched on here, so the course and year ids are
        ' looked up for the class.
        Dim dadosAnosNome = GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(IDTurma, 0, True)
        ImprimeSinteses(IDTurma, NomeTurma, IDAluno, IDMatricula, DataDe, DataAte, False, True, mostraReferenciaAnoLetivoCorrente, True, dadosAnosNome.IdCurso, dadosAnosNome.IdAno, True, True)

        ' Publishing here always passes False, whatever was passed to an earlier Print.
        _send = False

        Dim params As New PrePrintDTO
        params.Formato = DownloadContentType.Pdf
        params.Extensao = ".pdf"
        params.ComParametros = False
        ' Uses the PrePrintDTO overload with a fixed file name, unlike MostrarPDFGerado, which
        ' names the file after NomeReduzidoRelatorio.
        _pdf = PublishWithFileName(_send, params, "Sinteses.pdf")

        ' The returned stream wraps the same byte array that is stored in _pdf.
        Return New System.IO.MemoryStream(_pdf)
    End Function

    ''' <summary>
    ''' Click action set in the constructor, which always runs with send True.
    ''' </summary>
    Sub Print()
        Print(True)
    End Sub

    ''' <summary>
    ''' Dialog callback. It copies every option into fields, because ImprimeSinteses reads them from
    ''' there, and then hands the heavy work to a background task.
    ''' </summary>
    Private Sub Xpto(dto As InovarServices.Profissional.P051.DadosSinteses)


        ' The caption defaults to "Nº Periodo" from the period number and is replaced by the
        ' moment's own designation when a moment is chosen.
        Dim momentoDesignacao As String = dto.Periodo & "º Periodo"
        _momento = dto.Momento
        _ListaA = dto.ListaAlunos
        If dto.Momento IsNot Nothing Then
            momentoDesignacao = dto.Momento.Designacao
        End If

        Dim session = SessionHelper.GetFromSession()
        Dim appHelper = ApplicationHelper.GetFromApplication()

        _IDTurma = session.Report.FK_Turma
        _ValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()

        _NomeTurma = RelatoriosHelper.GetNomeTurma(_IDTurma, session.Report.Nome_Turma, session.ReportProfissional.NomeAnoDoProfissional, appHelper.Config_profissional.AnoCurricular123)
        _IDDaEscola = appHelper.Escola.ID

        _AnoLectivoPeriodoActivo = dto.Periodo

        _ConfigOrdemNAturalModulos = appHelper.Config_profissional.ConfigOrdemNAturalModulos
        _LogotiposRelatoriosDataTable = appHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = appHelper.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = session.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = momentoDesignacao
        _LicenciadoNosRelatorios = appHelper.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = appHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = appHelper.Config_profissional.MostraLicencaNosRelatorios
        _MostraObservacoesDT = dto.MostraObsDT
        _MostraObservacoesDocente = dto.MostraObsDocente
        _MostraApenasModulosComNotas = dto.ApenasModulosComNotas
        _MostraAssinaturaEE = dto.MostraAssinaturaEE
        _ImpWord = dto.ImpWord
        _AnoCurricular123 = appHelper.Config_profissional.AnoCurricular123
        _MostraDificuldades = dto.MostraDificuldades
        _MostraEstrategias = dto.MostraEstrategias
        _MostraFCTPAP = dto.MostraFCTPAP

        _CodigoEscolaMISI = appHelper.Escola_Profissional.CodigoMISI

        _MostraAverbamento = dto.MostraAverbamento

        ' Schools listed by NIF get the educational-advisor caption instead of the class-director
        ' one.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(appHelper.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a),"
        End If

        ' Only these options travel to the task as its argument. Everything else reaches it
        ' through the fields set above.
        Dim opcoesImpressao As New InovarServices.Profissional.P051.OpcoesImpressao
        opcoesImpressao.MostraMoradaEE = dto.MostraMoradaEE
        opcoesImpressao.MostraAvalQualitativa = dto.MostraAvaliacaoQualit
        opcoesImpressao.MostraDominiosParametros = dto.MostraDominio
        opcoesImpressao.MostraNotaDominio = dto.MostraNotaDominio
        opcoesImpressao.MostraAvaliacaoGlobal = dto.MostraAvaliacaoGlobal

        ' Runs ImprimirMapa051 in the background with the options and 5 * 60 as its limit
        ' argument, and calls MostrarPDFGerado afterwards.
        MyBase.StartAsyncTask(AddressOf Me.ImprimirMapa051, opcoesImpressao, AddressOf Me.MostrarPDFGerado, 5 * 60, "", Nothing)

    End Sub

    ''' <summary>
    ''' Reloads the disciplines and renders every selected student in turn. Course and year ids stay
    ''' 0 unless domains are shown. An exception stops the loop at that student, and pages added
    ''' before it remain. The Finally block marks the task finished on both success and failure, so
    ''' MostrarPDFGerado still runs.
    ''' </summary>
    Private Sub ImprimirMapa051(opcoesImpressao As InovarServices.Profissional.P051.OpcoesImpressao)
        _ErroBarraProgresso = ""
        Try

            ListaDisc = ServicoTurma.DaListaDisciplinasTurma(_IDTurma, _ValorFormulaParaMinutosTempoLectivo, False)

            Dim idCurso As Integer = 0
            Dim idAno As Integer = 0

            If opcoesImpressao.MostraDominiosParametros Then
                Dim dadosAnosNome = GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(_IDTurma, 0, True)
                idCurso = dadosAnosNome.IdCurso
                idAno = dadosAnosNome.IdAno
            End If


            For Each item In _ListaA
                ' Every student uses the full-year range from Print, and the dialog's qualitative,
                ' domain and global-evaluation choices.
                ImprimeSinteses(_IDTurma, _NomeTurma, item.FK_Aluno, item.IDMatricula, DataInicio, DataFim, True, False, opcoesImpressao.MostraAvalQualitativa, opcoesImpressao.MostraDominiosParametros, idCurso, idAno, opcoesImpressao.MostraNotaDominio, opcoesImpressao.MostraAvaliacaoGlobal)
            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
        Finally
            MyBase.SetAsyncTaskAsFinished()
        End Try
    End Sub

    ''' <summary>
    ''' Adds one page for one enrolment. Its data comes from the semester service when a moment is
    ''' set, or from the period-based service otherwise. It reads the display flags from fields, so
    ''' they must be set beforehand.
    ''' </summary>
    Private Sub ImprimeSinteses(IDTurma As Integer, NomeTurma As String, IDAluno As Integer, IDMatricula As Integer,
                                    DataInicio As Date, DataFim As Date, Todos As Boolean, Mapa051b As Boolean, MostraAvalQualitativa As Boolean,
                                    mostraDominiosParametros As Boolean, idCurso As Integer, idAno As Integer, mostraNotaDominio As Boolean, mostraAvaliacaoGlobal As Boolean)

        Me.Cursor = Cursors.WaitCursor

        Dim Sinteses As DataTable
        Dim Parametros As DataTable

        Dim Observacoes As String = ""

        ' The two services take the same inputs, except that the semester one needs the moment and
        ' school year, and the period one needs the period number.
        If (_momento IsNot Nothing) Then
            Dim dados As InovarServices.SemestresProfissional.P051.P051_Dados = InovarServices.SemestresProfissional.P051.GetDados(IDTurma, _IDDaEscola, IDAluno, IDMatricula, DataInicio, DataFim, _ConfigOrdemNAturalModulos,
                                                                     True, ListaDisc, _ValorFormulaParaMinutosTempoLectivo, _MostraApenasModulosComNotas, _AnoCurricular123, _MostraObservacoesDocente, _MostraFCTPAP, _MostraEstrategias, _MostraDificuldades, _momento, _anoLetivo, _CodigoEscolaMISI, mostraDominiosParametros, idAno)

            Sinteses = dados.Sinteses

            ' A student with no synthesis rows gets no page. The cursor is reset before leaving
            ' because the normal reset at the end is skipped.
            If Sinteses.Rows.Count = 0 Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Parametros = dados.Parametros
            Observacoes = dados.Observacoes
        Else
            Dim dados As InovarServices.Profissional.P051.P051_Dados =
                New InovarServices.Profissional.P051().GetDados(IDTurma, _IDDaEscola, IDAluno, IDMatricula, _AnoLectivoPeriodoActivo, DataInicio, DataFim, _ConfigOrdemNAturalModulos,
                                    True, ListaDisc, _ValorFormulaParaMinutosTempoLectivo, _MostraApenasModulosComNotas, _AnoCurricular123, _MostraObservacoesDocente, _MostraFCTPAP, _MostraEstrategias, _MostraDificuldades, _CodigoEscolaMISI, mostraDominiosParametros, idAno)

            Sinteses = dados.Sinteses

            If Sinteses.Rows.Count = 0 Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Parametros = dados.Parametros
            Observacoes = dados.Observacoes
        End If

        Dim DiretorTurma As String = RelatoriosHelper.GetNomeDiretorTurma(IDTurma)

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        '== Dados da 1ª página ==
        Dim constr As New Construtor
        Dim config As New Relatorios.Profissional.P51.Configuracao
        Dim form As New Formula

        ' The enrolment annotation text is the second item of the returned tuple and is only
        ' looked up when that option is on.
        If _MostraAverbamento Then
            Dim apoio = New UtilsMatriculaService().Get_Sigla_TextoAverbamentoAluno(IDMatricula)
            constr.Averbamento = apoio.Item2
        End If

        constr.NomeCurso = NomeCurso

        constr.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)
        constr.Turma = NomeTurma
        constr.AnoLetivoCorrente = _AnoLectivoTexto
        constr.Periodo = _AnoLectivoPeriodoActivoTexto
        constr.Observacoes = Observacoes
        constr.DiretorTurma = DiretorTurma
        constr.TituloDT = _TituloDT
        constr.NomeMod = "Mod. P051b"

        config.MostraAvalQualitativa = MostraAvalQualitativa
        config.MostraObservacoes = _MostraObservacoesDT
        config.MostraAssinaturaEE = _MostraAssinaturaEE
        config.MostraDificuldades = _MostraDificuldades
        config.MostraEstrategias = _MostraEstrategias
        config.MostraObservacoesDisciplina = _MostraObservacoesDocente
        config.MostraFCTPAP = _MostraFCTPAP
        config.MostraAverbamento = _MostraAverbamento
        ' These variant flags tell the shared P51 layout to render the P051b form and not the a or
        ' d variants.
        config.P51_ComCondicaoDestinatario = False
        config.P51a = False
        config.P51b = True
        config.P51d = False

        config.MostraDominio = mostraDominiosParametros
        config.MostraNotaDominio = mostraNotaDominio
        config.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal

        Dim mapa As New P51(constr, config)
        mapa.AddSource(Sinteses)
        mapa.AddSourceAvaliacaoQualitativaGlobal(Parametros)

        If config.MostraAvaliacaoGlobal Then
            ' The global evaluation is keyed by the moment id when one is set, and by the period
            ' number otherwise.
            Dim momento As Integer = If(_momento IsNot Nothing, _momento.Id, _AnoLectivoPeriodoActivo)
            mapa.AddSourceToAvaliacaoGlobal(New InovarServices.Profissional.P051().GetAvaliacaoGlobal(IDMatricula, IDTurma, idAno, idCurso, False, momento))
        End If

        ' Each page is added in Word format when Word output was chosen, or as PDF otherwise. The
        ' email path always sets _ImpWord to False, so it always gets PDF.
        AddPage(mapa, If(_ImpWord, DownloadContentType.MsWordformat, DownloadContentType.Pdf), False)

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Completion handler for the background task. It shows the captured error, or publishes the
    ''' accumulated pages as .docx or .pdf, named after the short report name.
    ''' </summary>
    Private Sub MostrarPDFGerado()

        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            _pdf = Me.PublishWithFileName(_send, If(_ImpWord, DownloadContentType.MsWordformat, DownloadContentType.Pdf), If(_ImpWord, ".docx", ".pdf"), Me.NomeReduzidoRelatorio, False)
        End If

    End Sub

End Class
