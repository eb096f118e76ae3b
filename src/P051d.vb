' Prints one information sheet per selected student for a class, as a PDF or Word file. Print
' checks that the school year has period dates and opens a selection dialog. The dialog hands the
' user's choices to Xpto, which works out the date window and copies session and application
' settings into fields. ImprimirMapa051 then reads those fields in a background task and calls
' ImprimeSinteses once per student, each adding a page. When the task ends, MostrarPDFGerado
' either shows the captured error or publishes the accumulated pages.
Imports System.Web.UI.WebControls
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarDal.IdentOrmModel
Imports InovarDal.OrmSpHelper
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Reporting
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports InovarServices.SemestresProfissional
Imports Relatorios.Profissional
Imports Relatorios.Profissional.P51

Public Class P051d
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton
    ''' <summary>
    ''' Captured in Print and only used later by MostrarPDFGerado when publishing.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Result of the last successful publish, exposed through PDF; stays Nothing until a run
    ''' publishes, and a failed run leaves the previous value in place.
    ''' </summary>
    Dim _pdf As Byte()
    Dim ServicoImpressoes As New ImpressoesServiceNew()
    Dim ServicoCurso As New CursoService()
    Dim ServicoTurma As New TurmaService()

    ''' <summary>
    ''' Date window passed to the per-student query, set by Xpto from either the period boundaries
    ''' or the chosen momento.
    ''' </summary>
    Dim DataInicio As Date
    Dim DataFim As Date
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
    Dim _MostraAssinaturaEE As Boolean = False
    Dim _ImpWord As Boolean = False
    ''' <summary>
    ''' Default signature caption; Xpto swaps it for schools whose NIF is in the business-context
    ''' list and never resets it on this instance.
    ''' </summary>
    Dim _TituloDT As String = "O(A) Diretor(a) de Turma,"
    Dim _AnoCurricular123 As Boolean = False

    Dim _anoLetivo As Integer
    Dim _momento As OrganizacaoPeriodo
    ''' <summary>
    ''' Students to print, replaced by Xpto with the dialog's list on each run; ImprimirMapa051
    ''' iterates it.
    ''' </summary>
    Dim _ListaA As New List(Of DTOListaAlunosDirectorTurma)
    Dim _MostraFCTPAP As Boolean = False
    Dim _CodigoEscolaMISI As String = ""
    Dim _MostraAverbamento As Boolean = False


    ''' <summary>
    ''' The button text comes from the school service, keyed by the menu name, with the fixed code
    ''' P051d given as both the second and third arguments.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)

        Me.NomeOriginalBotao = "P051d"
        Dim SESL As New InovarProfissionalDAL.DAL.EscolaService

        Me.ButtonText = SESL.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)

        Me.ButtonToolTip = "Ficha de informação (apenas módulos de anos anteriores, concluidos este ano)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    'Migração para TELERIK (nova funcao grava impressao ano letivo corrente).
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The send flag is stored here because publishing happens later, after the asynchronous
        ' work.
        _send = send
        Dim S = SessionHelper.GetFromSession()
        Dim ser = S.AnoLectivoProfissional
        _anoLetivo = ser.AnoLectivoInteiro

        ' Xpto builds its date windows from these period start dates, so printing stops here with
        ' a warning when they are undefined.
        If Not ser.IsInicioTermoPeriodosDefinido Then
            MyMsg.W("Não foi definido o início/termo dos períodos para o ano letivo atual.", "Impressões")
            Return
        End If


        ' Vai apresentar form para escolher Periodo/Semestre ou módulo.
        ' Só permite modulos se já tiverem DATA CONCLUSAO.

        Dim f = New JEscolherDadosSinteses
        f.PopulateForm(True, False, False, S.Report.FK_Turma, S.Report.FK_Aluno, "Incluir FCT")
        ' Nothing prints until the dialog calls Xpto with the chosen options.
        f.PodeImprimir = AddressOf Xpto
        f.ShowDialog()


    End Sub


    ''' <summary>
    ''' Runs when the dialog confirms, and must finish before the background task starts, because
    ''' ImprimirMapa051 and ImprimeSinteses only read the fields filled here.
    ''' </summary>
    Private Sub Xpto(dto As InovarServices.Profissional.P051.DadosSinteses)
        Dim SH = SessionHelper.GetFromSession()
        Dim AH = ApplicationHelper.GetFromApplication()
        ' Default label from the period number (for example 2 becomes "2.º Periodo"), overridden
        ' by the momento's Designacao when a momento was chosen.
        Dim dscrPer = dto.Periodo & ".º Periodo"

        Me._momento = dto.Momento
        _ListaA = dto.ListaAlunos

        If dto.Momento IsNot Nothing Then
            dscrPer = dto.Momento.Designacao
        End If

        ' Without a momento, each period ends the day before the next one starts, and period 3
        ' ends on 31 August of the year after AnoLectivoInteiro (year Y gives 31 August of Y+1).
        ' Any other period number matches no case, so the dates keep their earlier values.
        If dto.Momento Is Nothing Then
            Select Case dto.Periodo
                Case 1
                    DataInicio = SH.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                    DataFim = SH.AnoLectivoProfissional.AnoLectivoInicio2Periodo.AddDays(-1)
                Case 2
                    DataInicio = SH.AnoLectivoProfissional.AnoLectivoInicio2Periodo
                    DataFim = SH.AnoLectivoProfissional.AnoLectivoInicio3Periodo.AddDays(-1)
                Case 3
                    DataInicio = SH.AnoLectivoProfissional.AnoLectivoInicio3Periodo
                    DataFim = New DateTime(SH.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31).Date

            End Select
        Else
            DataInicio = dto.momento.Inicio
            DataFim = dto.Momento.Fim
        End If

        _IDTurma = SH.Report.FK_Turma
        _ValorFormulaParaMinutosTempoLectivo = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo()
        _NomeTurma = InovarServices.Profissional.RelatoriosHelper.GetNomeTurma(_IDTurma, SH.Report.Nome_Turma, SH.ReportProfissional.NomeAnoDoProfissional, AH.Config_profissional.AnoCurricular123)

        _IDDaEscola = AH.Escola.ID
        ' Holds the period number (1 to 3), which ImprimirMapa051 uses as the period id when no
        ' momento was chosen.
        _AnoLectivoPeriodoActivo = dto.Periodo 
        _ConfigOrdemNAturalModulos = AH.Config_profissional.ConfigOrdemNAturalModulos
        _LogotiposRelatoriosDataTable = AH.Escola_Profissional.LogotiposRelatoriosDataTable

        _EscolaNomeEscolaImpressao = AH.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = SH.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoPeriodoActivoTexto = dscrPer
        _LicenciadoNosRelatorios = AH.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AH.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AH.Config_profissional.MostraLicencaNosRelatorios
        _MostraAssinaturaEE = dto.MostraAssinaturaEE
        _ImpWord = dto.ImpWord
        _AnoCurricular123 = AH.Config_profissional.AnoCurricular123
        _MostraFCTPAP = dto.MostraFCTPAP
        _CodigoEscolaMISI = AH.Escola_Profissional.CodigoMISI
        _MostraAverbamento = dto.MostraAverbamento

        ' Schools whose NIF is in this list sign as educational advisor instead of class director.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(AH.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a),"
        End If

        ' Only these display options travel to the background task as its argument; the others
        ' reach it through fields.
        Dim oo = New InovarServices.Profissional.P051.OpcoesImpressao
        oo.MostraMoradaEE = dto.MostraMoradaEE
        oo.MostraAvalQualitativa = dto.MostraAvaliacaoQualit
        oo.MostraDominiosParametros = dto.MostraDominio
        oo.MostraNotaDominio = dto.MostraNotaDominio
        oo.MostraAvaliacaoGlobal = dto.MostraAvaliacaoGlobal

        ' ImprimirMapa051 receives the options, and MostrarPDFGerado is passed as the follow-up
        ' once the task reports it has finished.
        StartAsyncTask(AddressOf ImprimirMapa051, oo, AddressOf MostrarPDFGerado)
    End Sub

    ''' <summary>
    ''' Carries the exception text from the background task to MostrarPDFGerado; an empty value
    ''' means the run succeeded.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Course and year ids are looked up only when domains are shown, otherwise they stay 0. An
    ''' exception stops the loop for the remaining students, and Finally always marks the task
    ''' finished, so the follow-up runs even after a failure.
    ''' </summary>
    Private Sub ImprimirMapa051(opcoesImpressao As InovarServices.Profissional.P051.OpcoesImpressao)
        Me._ErroBarraProgresso = ""
        Try
            Dim idCurso As Integer = 0
            Dim idAno As Integer = 0

            If opcoesImpressao.MostraDominiosParametros Then
                Dim xx2 = InovarServices.GLOBAL_.Profissional.ProfisionalService.GetDadosAnosNomeEscolarTurma(_IDTurma)
                idCurso = xx2.IdCurso
                idAno = xx2.IdAno
            End If


            ' A chosen momento's id takes precedence; otherwise the plain period number is used as
            ' the period id.
            Dim idP = If(_momento IsNot Nothing, _momento.Id, _AnoLectivoPeriodoActivo)

            For Each item In _ListaA
                ImprimeSinteses(_IDTurma, _NomeTurma, item.FK_Aluno, DataInicio, DataFim, item.IDMatricula, idP, opcoesImpressao.MostraDominiosParametros, idCurso, idAno, opcoesImpressao.MostraNotaDominio, opcoesImpressao.MostraAvaliacaoGlobal)
            Next
        Catch ex As Exception
            Me._ErroBarraProgresso = ex.ToString
        Finally
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Adds one page for one student. When the query returns no rows, the cursor is restored and no
    ''' page is added, so that student is missing from the output.
    ''' </summary>
    Private Sub ImprimeSinteses(IDTurma As Integer, NomeTurma As String, IDAluno As Integer, DataInicio As Date, DataFim As Date, IDMatricula As Integer, idPeriodo As Integer, mostraDominiosParametros As Boolean, idCurso As Integer, idAno As Integer, mostraNotaDominio As Boolean, mostraAvaliacaoGlobal As Boolean)
        Dim ServicoImpressoes = New InovarServices.SemestresProfissional.P051
        Me.Cursor = Cursors.WaitCursor

        Dim dtb As DataTable = ServicoImpressoes.ImprimirSintesesAluno_P051d(IDTurma, _IDDaEscola, IDAluno, DataInicio, DataFim,
                                                                              _ConfigOrdemNAturalModulos, _ValorFormulaParaMinutosTempoLectivo, _AnoCurricular123, _MostraFCTPAP, _CodigoEscolaMISI, idPeriodo, mostraDominiosParametros, idAno)

        If dtb.Rows.Count = 0 Then Me.Cursor = Cursors.Default : Exit Sub

        Dim _NomeDiretorTurma As String = InovarServices.Profissional.RelatoriosHelper.GetNomeDiretorTurma(IDTurma)

        Dim nomeCursoNew As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        Dim conP As New Construtor

        If Me._MostraAverbamento Then
            ' Only the second item of the returned pair (the annotation text) is placed on the
            ' report.
            Dim dados = New InovarServices.Profissional.UtilsMatriculaService().Get_Sigla_TextoAverbamentoAluno(IDMatricula)
            conP.Averbamento = dados.Item2
        End If

        conP.NomeCurso = nomeCursoNew
        conP.AnoInicioFim = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

        conP.Turma = NomeTurma
        conP.AnoLetivoCorrente = _AnoLectivoTexto
        conP.Periodo = _AnoLectivoPeriodoActivoTexto
        conP.DiretorTurma = _NomeDiretorTurma
        conP.TituloDT = Me._TituloDT

        conP.NomeMod = "Mod. P051d"

        ' Turns on the P51d variant only and switches off the difficulties, strategies, subject
        ' notes and FCT/PAP sections, whatever the dialog chose for FCT.
        Dim conf = New Relatorios.Profissional.P51.Configuracao
        conf.MostraAssinaturaEE = _MostraAssinaturaEE
        conf.MostraDificuldades = False
        conf.MostraEstrategias = False
        conf.MostraObservacoesDisciplina = False
        conf.MostraFCTPAP = False
        conf.P51_ComCondicaoDestinatario = False
        conf.P51a = False
        conf.P51b = False
        conf.P51d = True

        conf.MostraAverbamento = Me._MostraAverbamento

        conf.MostraDominio = mostraDominiosParametros
        conf.MostraNotaDominio = mostraNotaDominio
        conf.MostraAvaliacaoGlobal = mostraAvaliacaoGlobal

        Dim rep = New P51(conP, conf)

        rep.AddSource(dtb)

        ' The qualitative source is always set to an empty table, while global evaluation data is
        ' fetched only when that option is on.
        rep.AddSourceAvaliacaoQualitativaGlobal(New DataTable)
        If conf.MostraAvaliacaoGlobal Then
            rep.AddSourceToAvaliacaoGlobal(New InovarServices.Profissional.P051().GetAvaliacaoGlobal(IDMatricula, IDTurma, idAno, idCurso, False, idPeriodo))
        End If

        ' Page format and the later publish format both come from _ImpWord, so all pages of a run
        ' share one format.
        AddPage(rep, If(_ImpWord, DownloadContentType.Word, DownloadContentType.PDF))

        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' On error, shows the text and skips publishing. Otherwise publishes all added pages with the
    ''' matching extension, named after the button text.
    ''' </summary>
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(Me._ErroBarraProgresso)
            Exit Sub
        End If


        Me._pdf = PublishWithFileName(Me._send, If(_ImpWord, DownloadContentType.Word, DownloadContentType.PDF), If(_ImpWord, ".docx", ".pdf"), Me.NomeReduzidoRelatorio)
    End Sub

#Region "RT"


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

    ''' <summary>
    ''' Every data requirement starts as false, and only a single class selection is then required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each RDN As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(RDN) = False
            Next

            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Turmas) = False

            Return r
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Offered only for the professional education level.
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoBasico_Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Parameterless entry point that prints with sending enabled.
    ''' </summary>
    Public Sub Print()
        Print(True)
    End Sub


#End Region


End Class
