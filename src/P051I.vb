' Builds the interim information sheet for vocational-education classes, one page per selected
' student, for a chosen assessment moment. Interactive use starts in Print, which reads the class
' and moment from the session and opens a selection dialog. Its callback Xpto copies the chosen
' options and school settings into fields. A background task, ImprimirMapa051, then runs each
' student through ImprimeSinteses, which appends the generated pages, and MostrarPDFGerado
' publishes the document or shows the captured error. Print_EmailComunicacoes fills the same
' fields with fixed values and produces the document synchronously as a PDF stream.
Imports System.ComponentModel
Imports Caracterizacao
Imports DataWareHouse
Imports Faturacao.Web
Imports i9.Services
Imports GUICaracterizacao
Imports InovarAlunos.EmbeddedResources.EmbeddedHelper
Imports InovarAlunos.Relatorios.Crystal
Imports InovarDestaques
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices
Imports InovarSisoDal
Imports ManuaisEscolares
Imports MembershipRolesProfiles.RGPD
Imports Newtonsoft.Json
Imports SubSonic

Public Class P051I
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Print stores this flag and MostrarPDFGerado later passes it to the publish call;
    ''' Print_EmailComunicacoes sets it to False before publishing.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last published document and is returned by the PDF property; it stays
    ''' Nothing until a publish has run.
    ''' </summary>
    Dim _pdf As Byte()

#Region "Propriedades"

    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesServiceNew
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Dim ServicoProfessor As New InovarProfissionalDAL.DAL.ProfessorService
    Dim ServicoMatricula As New InovarProfissionalDAL.DAL.MatriculaService

    Dim ListaDisc As New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
    Dim sImprProfissional As New InovarServices.Profissional.P051I

    Dim DataInicio As Date
    Dim DataFim As Date
    Dim _IDTurma As Integer = 0
    ''' <summary>
    ''' Taken from UtilsProfissional in Xpto or supplied by the caller of Print_EmailComunicacoes,
    ''' and passed both to the discipline-list queries and to the report service.
    ''' </summary>
    Private _ValorFormulaParaMinutosTempoLectivo As Double = 0.0
    Dim _NomeTurma As String = ""
    Dim _IDDaEscola As Integer = 0
    Private _ConfigOrdemNAturalModulos As Boolean = False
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
    ''' Default signature caption; Xpto replaces it when the school's NIF is in the business-context
    ''' list.
    ''' </summary>
    Dim _TituloDT As String = "O(A) Diretor(a) de Turma,"
    Dim _AnoCurricular123 As Boolean = False
    Dim _MostraDificuldades As Boolean = True
    Dim _MostraEstrategias As Boolean = True
    Dim _IP As String = ""
    Dim _TodasDisciplinas As Boolean = False
    Private _anoLetivo As Integer
    ''' <summary>
    ''' Assessment moment that supplies the description, end date and primary key for the report;
    ''' ImprimeSinteses reads its key, so it must be set before any page is built.
    ''' </summary>
    Dim _momento As Inovarservices.DALDTOs.DTOMomentoAvalIntercalar

    ''' <summary>
    ''' Students chosen in the dialog; ImprimirMapa051 builds one set of pages per entry, and the
    ''' whole list is also handed to the report service.
    ''' </summary>
    Private _ListaA As New List(Of DTOListaAlunosDirectorTurma)

    Dim _CodigoEscolaMISI As String = ""
    Dim _UsarDatasDoInicioPercurso As Boolean = False
    Dim _IncluirFCT As Boolean = False
    ''' <summary>
    ''' Written by the background task and read by MostrarPDFGerado; an empty value means the run
    ''' succeeded.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

#End Region

    ''' <summary>
    ''' Sets the report identity and wires the print click to Print(); the school service resolves
    ''' ButtonText from the menu name, with "P051I" passed as the button's base name.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        MyBase.New()

        NomeOriginalBotao = "P051I"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Ficha de informação - Intercalar"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Imprimir EE
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Dim Sessao As SessionHelper = SessionHelper.GetFromSession()
        ' Users with E_GALMELIO set get no dialog, and nothing is printed.
        If Sessao.User.E_INOVAR Then Exit Sub
        _IDTurma = Sessao.Report.FK_Turma
        _momento = Sessao.ReportProfissional.Reporting_MomentoAvaliacaoIntercalar
        ' Without a moment there is no description, end date or key for the report, so the user is
        ' warned and no dialog is shown.
        If _momento Is Nothing Then
            MyMsg.W("Não indicou o momento de avaliação", "Impressões")
            Exit Sub
        End If
        ' The start date is the first-term start of the vocational school year; the end date comes
        ' later, in Xpto, from the chosen moment.
        DataInicio = Sessao.AnoLectivoProfissional.AnoLectivoInicio1Periodo


        Dim jEscolher As New JEscolherDadosSintesesIntercalar With {.mostraMoradaEE = True}
        jEscolher.PopulateForm(False, True, _IDTurma, Sessao.Report.FK_Aluno, _momento, Sessao.ReportProfissional.Reporting_PK_MomentoAvaliacaoIntercalar)
        ' The dialog calls Xpto when the user confirms, and that is where printing actually
        ' begins.
        jEscolher.PodeImprimir = AddressOf Xpto

        jEscolher.ShowDialog()
    End Sub

    ''' <summary>
    ''' Descrição do nome do relatório
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Nome reduzido que identifica o relatório
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Só poderei dizer que preciso de uma turma, mas assim, é porque tenho de ter sempre uma turma 
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts as False and only Turma is switched on, so a
            ' single class is the one requirement declared.
            Dim lista = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each prop As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                lista(prop) = False
            Next
            lista(ReportDataNeeded.Turma) = True
            lista(ReportDataNeeded.Turmas) = False
            Return lista
        End Get
    End Property

    ''' <summary>
    ''' Funciona apenas para Ensino Profissional
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.PROFISSIONAL}
        End Get
    End Property

    ''' <summary>
    ''' Devolve a versao PDF do documento gerado
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Imprimir para tratar das Comunicações
    ''' </summary>
    Public Function Print_EmailComunicacoes(IDTurma As Integer, NomeTurma As String, IDMatricula As Integer, IDAluno As Integer, DataDe As Date, DataAte As Date, ListaDisc As List(Of DTODisciplinasTurma), AnoLectivoTexto As String, ValorFormulaParaMinutosTempoLectivo As Double, momento As Inovarservices.DALDTOs.DTOMomentoAvalIntercalar) As IO.Stream
        ' Writes the class, student and enrolment into the session's report helper, so later
        ' readers of the session see the student being emailed.
        Dim reportHelper = SessionHelper.GetFromSession().Report
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

        reportHelper.FK_Turma = IDTurma
        reportHelper.Nome_Turma = NomeTurma
        reportHelper.FK_Matricula = IDMatricula
        reportHelper.FK_Aluno = IDAluno

        ' Options are fixed here instead of coming from the dialog: observations, strategies and
        ' difficulties are shown, only modules with grades are listed, and _ImpWord set to False
        ' keeps the output PDF.
        _MostraObservacoesDT = True
        _MostraObservacoesDocente = True
        _MostraApenasModulosComNotas = True
        _MostraAssinaturaEE = False
        _ImpWord = False
        _UsarDatasDoInicioPercurso = False
        _MostraApenasModulosComNotas = True

        _MostraEstrategias = True
        _MostraDificuldades = True

        _IDDaEscola = app.Escola.ID
        _AnoLectivoTexto = AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = momento._DescricaoMomento

        _ConfigOrdemNAturalModulos = app.Config_profissional.ConfigOrdemNAturalModulos
        _ValorFormulaParaMinutosTempoLectivo = ValorFormulaParaMinutosTempoLectivo

        _AnoCurricular123 = app.Config_profissional.AnoCurricular123


        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios

        _CodigoEscolaMISI = app.Escola_Profissional.CodigoMISI
        _IncluirFCT = False

        _anoLetivo = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro
        _momento = momento

        ' This year test feeds the qualitative-evaluation argument of ImprimeSinteses, while the
        ' guardian-address argument is passed as False; for example, year 2020 gives True and 2021
        ' gives False.
        Dim MostraEE = _anoLetivo < 2021
        ' Dates come from the caller rather than the session; domains, the grade per domain and
        ' the global assessment are all switched on, with course and year left at 0.
        ImprimeSinteses(IDTurma, NomeTurma, IDAluno, IDMatricula, DataDe, DataAte, False, False, False, MostraEE, ListaDisc, True, 0, 0, True, True)

        _send = False

        Dim pre = New PrePrintDTO With {.Formato = DownloadContentType.Pdf, .Extensao = ".pdf"}
        ' The bytes are kept in _pdf and also wrapped in the returned MemoryStream, so the PDF
        ' property reflects this run.
        _pdf = Me.PublishWithFileName(_send, pre, "Sinteses.pdf")

        Dim ms As System.IO.Stream = New System.IO.MemoryStream(_pdf)
        Return ms
    End Function

    Public Sub Print()
        Print(True)
    End Sub

#Region "Imprimir do JEscolher"
    ''' <summary>
    ''' Dialog callback that stores every option in fields before the background task starts,
    ''' because ImprimirMapa051 receives only the OpcoesImpressao object as its argument.
    ''' </summary>
    Private Sub Xpto(dto As InovarServices.Profissional.P051.DadosSinteses)

        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

        _IDTurma = sessao.Report.FK_Turma
        _momento = dto.MomentoIntercalar
        _ListaA = dto.ListaAlunos

        Dim NomeExtenso As String = _momento._DescricaoMomento
        ' Only the date part of the moment's end is kept, as the report's upper bound.
        DataFim = _momento._DataFim.Date

        _ValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo

        _NomeTurma = Profissional.RelatoriosHelper.GetNomeTurma(_IDTurma, sessao.Report.Nome_Turma, sessao.ReportProfissional.NomeAnoDoProfissional, app.Config_profissional.AnoCurricular123)

        _IDDaEscola = app.Escola.ID

        _ConfigOrdemNAturalModulos = app.Config_profissional.ConfigOrdemNAturalModulos

        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessao.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = NomeExtenso

        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios

        _MostraObservacoesDT = dto.MostraObsDT
        _MostraObservacoesDocente = dto.MostraObsDocente
        _MostraApenasModulosComNotas = dto.ApenasModulosComNotas
        _MostraAssinaturaEE = dto.MostraAssinaturaEE
        _ImpWord = dto.ImpWord

        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _MostraDificuldades = dto.MostraDificuldades
        _MostraEstrategias = dto.MostraEstrategias

        ' The caller IP is captured here, on the request, and SaveRGPD uses it later inside the
        ' background task.
        _IP = General.GetCallerIP(Me)

        _TodasDisciplinas = dto.TodasDisciplinas

        _CodigoEscolaMISI = app.Escola_Profissional.CodigoMISI
        _UsarDatasDoInicioPercurso = dto.UsarDatasDoInicioPercurso

        _anoLetivo = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro
        _IncluirFCT = dto.MostraFCTPAP

        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(app.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a),"
        End If

        Dim opcoesImpressao = New InovarServices.Profissional.P051.OpcoesImpressao With
            {
                .MostraMoradaEE = dto.MostraMoradaEE,
                .MostraAvalQualitativa = dto.MostraAvaliacaoQualit,
                .MostraDominiosParametros = dto.MostraDominio,
                .MostraNotaDominio = dto.MostraNotaDominio,
                .MostraAvaliacaoGlobal = dto.MostraAvaliacaoGlobal
                }

        ' Runs ImprimirMapa051 in the background with these options and calls MostrarPDFGerado
        ' when it ends; the remaining arguments are passed as given.
        StartAsyncTask(AddressOf ImprimirMapa051, opcoesImpressao, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    Private Sub ImprimirMapa051(opcoesImpressao As InovarServices.Profissional.P051.OpcoesImpressao)
        ' Cleared first so that an error from an earlier run does not block publishing this one.
        _ErroBarraProgresso = ""
        Try
            Dim MostraMoradaEE As Boolean = opcoesImpressao.MostraMoradaEE
            Dim MostraAvalQualitativa As Boolean = opcoesImpressao.MostraAvalQualitativa
            Dim mostraDominios As Boolean = opcoesImpressao.MostraDominiosParametros

            ' TodasDisciplinas selects the query that also includes earlier years' disciplines;
            ' the other query is called with False as its third argument.
            If _TodasDisciplinas Then
                ListaDisc = ServicoTurma.DaListaDisciplinasTurmaComAnosAnteriores(_IDTurma, _ValorFormulaParaMinutosTempoLectivo)
            Else
                ListaDisc = ServicoTurma.DaListaDisciplinasTurma(_IDTurma, _ValorFormulaParaMinutosTempoLectivo, False)
            End If

            If MostraMoradaEE Then
                ' Duplicate enrolments collapse before the guardians' keys are looked up for the
                ' access log; for example, rows with IDs 10, 10 and 12 give [10, 12].
                Dim LFKEE As List(Of Integer) = (From item In _ListaA
                                                 Select item.IDMatricula).Distinct.ToList
                If LFKEE.Count > 0 Then
                    SaveRGPD(ServicoMatricula.GetPKEncarregadoEducacao(LFKEE))
                End If
            End If

            Dim idCurso = 0
            Dim idAno = 0
            ' Course and year are fetched only when domains are shown; otherwise both stay 0.
            If mostraDominios Then
                Dim dt = InovarServices.GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(_IDTurma, 0, True)
                idCurso = dt.IdCurso
                idAno = dt.IdAno
            End If

            ' Each student adds pages to the same document, in the order of _ListaA.
            For Each rowA As DTOListaAlunosDirectorTurma In _ListaA
                ImprimeSinteses(_IDTurma, _NomeTurma, rowA.FK_Aluno, rowA.IDMatricula, DataInicio, DataFim, True, False, MostraMoradaEE, MostraAvalQualitativa, ListaDisc,
                                mostraDominios, idCurso, idAno, opcoesImpressao.MostraNotaDominio, opcoesImpressao.MostraAvaliacaoGlobal)
            Next
        Catch ex As Exception
            ' Any exception stops the loop and is kept as text for MostrarPDFGerado instead of
            ' propagating out of the task.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' The Finally block marks the task as finished even after an error, so the completion
            ' callback still runs.
            SetAsyncTaskAsFinished()
        End Try
    End Sub

    Private Sub ImprimeSinteses(IDTurma As Integer, NomeTurma As String, IDAluno As Integer, IDMatricula As Integer, DataInicio As Date,
                                DataFim As Date, Todos As Boolean, Mapa051b As Boolean, MostraEE As Boolean, MostraAvalQualitativa As Boolean,
                                ListaDisc As List(Of DTODisciplinasTurma), mostraDominiosParametros As Boolean, idCurso As Integer,
                                idAno As Integer, mostraNotaDominio As Boolean, mostraAvaliacaoGlobal As Boolean)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' _ImpWord chooses Word or PDF output; MostrarPDFGerado applies the same flag to pick the
        ' extension.
        Dim ft = If(_ImpWord, DownloadContentType.Word, DownloadContentType.Pdf)

        ' Flags come partly from parameters and partly from fields set by Xpto or
        ' Print_EmailComunicacoes; the moment's key selects which interim assessment is read.
        Dim pdf = sImprProfissional.ImprimeP051I(_ListaA, IDTurma, IDMatricula, _IDDaEscola, IDAluno, DataInicio, DataFim, _ConfigOrdemNAturalModulos,
                                                 _UsarDatasDoInicioPercurso, ListaDisc, _ValorFormulaParaMinutosTempoLectivo, MostraEE,
                                                 _MostraApenasModulosComNotas, _AnoCurricular123, _MostraObservacoesDocente,
                                                 _MostraEstrategias, _MostraDificuldades, _CodigoEscolaMISI,
                                                 _momento._PKMomentoAvaliacao, NomeTurma, _AnoLectivoTexto,
                                                 _AnoLectivoPeriodoActivoTexto, _TituloDT, MostraAvalQualitativa,
                                                 _MostraObservacoesDT, _MostraAssinaturaEE, "Mod. P051I", ft, _anoLetivo, _IncluirFCT, mostraDominiosParametros, idCurso, idAno, mostraNotaDominio, mostraAvaliacaoGlobal)

        ' A Nothing result adds no page.
        If Not IsNothing(pdf) Then
            Me.AddPage(pdf)
        End If
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Sub MostrarPDFGerado()
        ' Trim makes an error text made only of whitespace count as no error.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' Published under the short report name with .docx or .pdf matching the format used
            ' for the pages; _send is the value Print received.
            _pdf = PublishWithFileName(_send, If(_ImpWord, DownloadContentType.Word, DownloadContentType.Pdf), If(_ImpWord, ".docx", ".pdf"), NomeReduzidoRelatorio, False)
        End If
    End Sub

    Private Sub SaveRGPD(LFKEE As List(Of Integer))
        ' An empty list writes no log.
        If LFKEE.Count = 0 Then Exit Sub

        ' The log records that the guardian's address and postal code were displayed for these
        ' entities.
        Dim LStrings = New List(Of String)({"Morada EE", "Código Postal EE"})

        Dim ListClassMembers = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)

        Dim ListaLog = New List(Of RGPD_Log)

        ' The location joins the short and long report names with a hyphen.
        Dim local = $"{NomeReduzidoRelatorio}-{NomeExtensoRelatorio}"

        ' A single log entry covers all the guardians, together with the requester's IP and user
        ' entity.
        ListaLog.Add(RGPD_Helper.BuildLog(_IP, local, ListClassMembers, LStrings, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If ListaLog.Any() Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(ListaLog)
        End If
    End Sub

#End Region


End Class
