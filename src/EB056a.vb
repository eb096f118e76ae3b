' Prints the interim assessment record for one class as a report button, one page per enrolment,
' published together as a single document. Print takes the class from the session and then either
' prints at once for email communications or opens the options dialog, whose callback is the
' public Imprime. Imprime checks the interim date and the selection, loads the class's levels and
' cycle into fields, and runs PrintMassiveData either directly or on an ASyncTask, with
' DoFinalWork publishing afterwards. ImprimeMapa builds each page from period-based or
' semester-based data and collects the guardian records that feed the RGPD log. Run state lives in
' instance fields, so SetDadosRGPD must run before any page is built.
Imports Relatorios.Alunos
Imports System.Drawing.Printing
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarMais.Core
Imports InovarMais.Reporting
Imports i9.Services.Reports
Imports InovarMais.Core.Shared
Imports Telerik.Reporting
Imports Relatorios.Common
Imports MembershipRolesProfiles.RGPD

Public Class EB056a
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes

#Region "Variaveis"
    ''' <summary>
    ''' Set by Print from the current session, or by PrintComunicacoes from the supplied report DTO;
    ''' the enrolment selection and school year are read from it.
    ''' </summary>
    Private _mysession As SessionHelper

    ''' <summary>
    ''' Passed to PublishWithFileName in DoFinalWork; it stays True unless Print(send) or
    ''' PrintComunicacoes sets it.
    ''' </summary>
    Private _send As Boolean = True

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Guardian records gathered by ImprimeMapa, one per page, and logged by DoFinalWork only when
    ''' addresses are printed; SetDadosRGPD recreates it for each run.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)

    ''' <summary>
    ''' When True, the options dialog offers global assessments and both listing services receive
    ''' True; subclasses turn it off through ComParametros.
    ''' </summary>
    Private _comParametros As Boolean = True

    ''' <summary>
    ''' Silences the "no pupil selected" warning on the non-interactive paths (email and
    ''' communications).
    ''' </summary>
    Private _showWarning As Boolean
#End Region

#Region "Gerir Botão"
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB056a") 'ultima letra sempre em letra pequena
        ButtonToolTip = "Registo de Avaliação (Avaliações Intercalares)"

        '<-----Não alterar esta linha
        Me.SetActionToPrintClick(AddressOf Print)
        '<-----
    End Sub

    ''' <summary>
    ''' Preset options used only by the email communications branch of Print; the dialog path passes
    ''' its own options to Imprime.
    ''' </summary>
    Private options As PrePrintDTO

#End Region

#Region "Imprimir"
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' External entry point: it records whether the result is sent and then follows the same flow
    ''' as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                    NivelEnsino.EnsinoEspecializado,
                    NivelEnsino.EnsinoVocacional,
                    NivelEnsino.Pre_Escolar,
            NivelEnsino.Manual_de_Aprendizagem_Vol_I,
            NivelEnsino.Manual_de_Aprendizagem_Vol_II,
            NivelEnsino.INDIFERENCIADO,
            NivelEnsino.Ensino_Basico_2_Ciclo
                    }
        End Get
    End Property

    ''' <summary>
    ''' Every enum value starts as False so the dictionary always has all keys; only class, school
    ''' year, pupil, pupils and all situations are then required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim lista As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each data As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                lista(data) = False
            Next

            lista(ReportDataNeeded.Turma) = True
            lista(ReportDataNeeded.AnoLectivo) = True
            lista(ReportDataNeeded.Aluno) = True
            lista(ReportDataNeeded.Alunos) = True
            lista(ReportDataNeeded.TodasSituacoes) = True

            Return lista
        End Get
    End Property


    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private _pkTurma As Integer

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        _showWarning = True

        _mysession = SessionHelper.GetFromSession()

        ' ImprimeMapa reads this field, not data.IDTurma, for all class-level lookups, so it must
        ' be set before any page is built.
        _pkTurma = _mysession.Report.FK_Turma

        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())

        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False
            If options Is Nothing Then SetPreConfigs(New PrePrintDTO() With {.TodosAlunos = False})
            Imprime(options, False, Nothing)
            Return
        End If

        ' A class must come from the single selection before options are shown, because
        ' printing uses that class.
        If _pkTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        OpenOptions()
    End Sub

    Public Overridable Sub OpenOptions()

        ' The first entry depends on whether the school year uses semesters (DominiosNotas instead
        ' of AvaliacaoQualitativa), so in semester years DominiosNotas appears both first and
        ' later in the list.
        Dim opcoes As List(Of PrePrint.Opcao) = (New PrePrint.Opcao() {
                        If(Vars.SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession.AnoLectivo.Inteiro), PrePrint.Opcao.DominiosNotas, PrePrint.Opcao.AvaliacaoQualitativa),
                        PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.DominiosNotas, PrePrint.Opcao.ImpressaoContinua,
                        PrePrint.Opcao.NumeroAluno, PrePrint.Opcao.ImprimeNivelAno, PrePrint.Opcao.ComMorada, PrePrint.Opcao.Alinea, PrePrint.Opcao.FolhaEmBrancoSeparar
                }).ToList()

        If _comParametros Then opcoes.Add(PrePrint.Opcao.ComAvaliacoesGlobais)

        ' The dialog calls back the public one-argument Imprime, which always prints with
        ' progress.
        PrePrint.Open(AddressOf Imprime, opcoes.ToArray())

    End Sub

    Private _pdf As Byte()
    ''' <summary>
    ''' Dialog callback; comProgress True runs the pages on a background task and shows warnings.
    ''' </summary>
    Public Sub Imprime(options As PrePrintDTO)
        Imprime(options, True, Nothing)
    End Sub


    Private _tipo As DownloadContentType
    Private _extensao As String
    ''' <summary>
    ''' Uses the keys of the session report's Matriculas as the selected enrolments and its
    ''' FK_Matricula as the current one.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO, comProgress As Boolean, dtoR As DTOReport)
        Dim s = _mysession.Report

        Imprime(s.FK_Matricula, s.FK_Turma, s.Matriculas.Keys.ToList(), options, comProgress, dtoR)
    End Sub

    Private Sub Imprime(idMatricula As Integer, idTurma As Integer, idsMatriculas As List(Of Integer), options As PrePrintDTO, comProgress As Boolean, dtoR As DTOReport)


        ' Kept in fields because DoFinalWork and ImprimeMapa use them later, possibly after the
        ' background task finishes.
        _tipo = options.Formato
        _extensao = options.Extensao

        ' In period-based years an interim date must be defined for the chosen period and class;
        ' semester years skip this check. The warning appears only on interactive runs, otherwise
        ' it returns silently.
        If Not Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro) AndAlso Not AnoLectivoService.HasDataIntercalar(options.Periodo, idTurma) Then
            If comProgress Then MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do " &
                                       Resources.Lang.Periodo.ToLower() & " não está definida.")
            Return
        End If

        ' An empty selection is rejected unless all pupils of the class are printed.
        If options.TodosAlunos = False AndAlso idsMatriculas.Count = 0 Then
            If _showWarning Then MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        ' One data object carries the options and selection into the worker; PrintMassiveData
        ' overwrites its PK_Matricula for each pupil.
        Dim s As New EB056.MyDataEB056(idMatricula, UtilsNewLayout.DaListaDatasPeriodos(), options.ImprimirNotasInternas, options.Alineas, dtoR)
        s.dtoReport.PrePrintConfis = options
        s.TodosAlunos = options.TodosAlunos

        s.Matriculas = idsMatriculas
        s.IDTurma = idTurma
        s.ComMorada = options.ComMorada

        ' Levels and cycle are read once per class and shared by every page ImprimeMapa builds.
        Dim servNL = New TurmaServiceNovoLayout()
        _niveis = servNL.VerificaAnoTurmaPelaTurma(idTurma)
        _ciclo = servNL.DaNivelEnsinoTurma(idTurma)

        ' Without progress the pages and publication run inline, so _pdf is set when the call
        ' returns; otherwise DoFinalWork runs as the task's continuation.
        If comProgress = False Then
            PrintMassiveData(s)
            DoFinalWork(s)
        Else
            Dim atask As New ASyncTask(300)
            atask.Run(AddressOf PrintMassiveData, s, Sub() DoFinalWork(s))
        End If


    End Sub

    Private Sub PrintMassiveData(param As Object)
        Dim data = CType(param, EB056.MyDataEB056)
        If data.TodosAlunos Then
            Dim idTurma = data.IDTurma
            For Each aluno In New TurmaServiceNovoLayout().DaListaAlunosTurma(idTurma, {1, 4, 6, 8}).OrderBy(Function(x) x.NomeAluno)
                data.PK_Matricula = aluno.FK_Matricula
                Me.ImprimeMapa(data)
            Next

        ElseIf data.Matriculas.Count > 0 Then

            For Each idMat In data.Matriculas
                data.PK_Matricula = idMat
                Me.ImprimeMapa(data)
            Next
        End If

    End Sub

    Private Sub DoFinalWork(param As EB056.MyDataEB056)
        ' Publishes every page added so far, honouring the blank-separator-sheet option, and keeps
        ' the bytes for the PDF property.
        _pdf = Me.PublishWithFileName(_send, _tipo, _extensao, Me.NomeReduzidoRelatorio, param.dtoReport.PrePrintConfis.FolhaEmBrancoSeparar)
        ' The RGPD log is written only when guardian addresses were shown on the pages.
        If param.ComMorada Then SaveRGPDLog(_encEdus)
    End Sub

    Private _niveis As Dictionary(Of NivelEnsino, Boolean)
    Private _ciclo As String

#Region "Mapa"
    ''' <summary>
    ''' Builds and adds one page for data.PK_Matricula, using the class fields _pkTurma, _niveis,
    ''' _ciclo and _comParametros.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal data As EB056.MyDataEB056)
        Dim ws As New TurmaServiceNovoLayout
        Dim matr = New Matricula(data.PK_Matricula)
        Dim aluno = New InovarServices.GLOBAL_.AlunoService().GetIdentificacaoSimples(matr.Fk_Aluno)
        Dim Calc_Sum As Boolean = data.dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(Me._pkTurma)

        ' Default caption is the period name followed by " Intercalar"; the semester branch
        ' replaces it with the moment's name.
        Dim nomePeriodo = data.dtoReport.PrePrintConfis.Periodo.ToStringPeriodo() & " Intercalar"

        Dim t As New DataTable

        Dim MA As String = ""
        Dim AG As String = ""
        ' For period years the global assessment is looked up by period with per-year data
        ' included; the semester branch switches to the interim moment id and excludes per-year
        ' data.
        Dim avaliacaoGlobal = data.dtoReport.PrePrintConfis.Periodo
        Dim containsAvaliacaoParAno = True
        ' Semester years take support measures, global appraisal and the grade table from the
        ' interim moment; period years take them from the chosen period.
        If Vars.SingularCases.EscolaUsaSemestres(data.dtoReport.MySession.AnoLectivo.Inteiro) Then
            Dim SMA = New ProfessorService().DaEquipaPedagogicaSinteses(matr.Pk_Matricula, data.dtoReport.PrePrintConfis.MomentoIntercalar.Id)
            MA = SMA.MedidasApoio
            AG = SMA.ApreciacaoGlobal
            t = New Global.InovarServices.Semestres.Relatorios.EB056a().ListarSemestres(Me._pkTurma, data.PK_Matricula, aluno.IdAluno, data.dtoReport.PrePrintConfis.MomentoIntercalar, Calc_Sum,
                                                                  _comParametros, True)
            avaliacaoGlobal = data.dtoReport.PrePrintConfis.MomentoIntercalar.Id
            containsAvaliacaoParAno = False
            nomePeriodo = SemestresReportsHelper.GetNomeMomento(data.dtoReport.PrePrintConfis.MomentoIntercalar.Id)
        Else
            Dim S = New ProfessorService().DaEquipaPedagogicaSintesesIntercalar(matr.Pk_Matricula, data.dtoReport.PrePrintConfis.Periodo)
            MA = S.MedidasApoio
            AG = S.ApreciacaoGlobal
            t = New Global.InovarServices.EnsinoBasico.Impressao.EB056().ListarA(Me._pkTurma, data.PK_Matricula, data.dtoReport.PrePrintConfis.Periodo, Calc_Sum, _comParametros, True)
        End If


        Dim TService = New TurmaService
        Dim UService As New InovarServices.GLOBAL_.UtilService

        Dim transita As String = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(matr.Pk_Matricula, Me._pkTurma)

        Dim editTurma = New Turma(Me._pkTurma)
        ' Undifferentiated classes use the class's year for both names; other classes use the
        ' pupil's year in the class, while editaAno2 is always the class's year.
        Dim editaAno = If(_niveis(NivelEnsino.INDIFERENCIADO), New NomeAnoEscolar(editTurma.Fk_Ano), New NomeAnoEscolar(matr.Fk_AnoNaTurma))
        Dim editaAno2 = New NomeAnoEscolar(editTurma.Fk_Ano)
        Dim nomeAno = editaAno.Designacao
        Dim NomeTurma = editTurma.Designacao

        Dim nomeEE = ""
        Dim morada = ""
        Dim localidade = ""
        Dim codigoPostal = ""

        Dim EncEdu = New MatriculaService().DaDadosEncarregadoEducacao(matr.Fk_EncarregadoEducacao)

        nomeEE = EncEdu.Nome
        morada = EncEdu.Residencia
        ' Postcode line joins both postcode parts and the locality, e.g. CP4 "1234", CP3 "567" and
        ' Localidade "Vila" give "1234-567 Vila".
        codigoPostal = EncEdu.CP4 & "-" & EncEdu.CP3 & " " & EncEdu.Localidade
        ' Added on every page, whether or not addresses are printed; DoFinalWork decides whether
        ' to log.
        _encEdus.Add(EncEdu)

        Dim alineas As String = ""
        ' The alinea text comes from the first row's "Alinea" column; an empty table leaves it
        ' empty.
        If t.Rows.Count > 0 Then
            alineas = t.Rows(0).[Try]("Alinea")
        End If

        ' Specialised and vocational levels show "--". Otherwise the level is the year name, and
        ' with ImprimirNivelAno it becomes pupil year/class year, e.g. "A" and "B" give "A/B".
        Dim _Nivel = If(_niveis(NivelEnsino.EnsinoEspecializado) OrElse
            _niveis(NivelEnsino.EnsinoVocacional), "--", editaAno.Designacao)

        If data.dtoReport.PrePrintConfis.ImprimirNivelAno Then
            _Nivel = If(_niveis(NivelEnsino.EnsinoEspecializado) OrElse
                           _niveis(NivelEnsino.EnsinoVocacional), "--", editaAno.Designacao & "/" & editaAno2.Designacao)
        End If


        ' The pupil number is either the process number or the class order number, depending on
        ' the option; null support and appraisal texts become empty; continuous printing turns off
        ' one-subject-per-page.
        Dim rpt = New Global.Relatorios.Alunos.EB056(New Global.Relatorios.Alunos.EB056.Construtor() With {
                      .IDRelatorio = Me.NomeReduzidoRelatorio,
                      .EncEducacao = nomeEE,
                      .MoradaEE = morada,
                      .LocalidadeEE = localidade,
                      .CodigoPostalEE = codigoPostal,
                        .CicloEnsino = _ciclo,
                      .AnoLetivo = data.dtoReport.MySession.AnoLectivo.Texto,
                      .Periodo = nomePeriodo,
                        .Ano = TService.DaNomeAnoTurmaFormatado(Me._pkTurma),
                      .Turma = TService.DaDesignacaoTurma(Me._pkTurma),
                      .NomeAluno = aluno.Nome,
                      .NProcesso = If(data.dtoReport.PrePrintConfis.NumeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, CStr(aluno.Processo), CStr(matr.NumeroOrdemTurma)),
                      .Nivel = _Nivel,
                      .MedidasApoio = If(MA Is Nothing, "", MA),
                      .ApreciacaoGlobal = If(AG Is Nothing, "", AG),
                      .Alineas = alineas,
                .Transita = transita,
                .TituloDocente = Global.InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(matr.Fk_Nivel)
                    }, New Global.Relatorios.Alunos.EB056.Configuracao() With {.Intercalar = True,
                                .MostraNotaDominio = data.dtoReport.PrePrintConfis.MostraNotaDoDominio,
                                .MostraDominio = data.dtoReport.PrePrintConfis.MostraDominio,
                                .MostraAvaliacaoGlobal = data.dtoReport.PrePrintConfis.ComAvaliacoesGlobais,
                                .MostraTransita = False,
                                .DisciplinaNaMesmaPagina = Not data.dtoReport.PrePrintConfis.ImpressaoContinua,
                               .NumeroAluno = If(data.dtoReport.PrePrintConfis.NumeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, Enums.NumeroAluno.Processo, Enums.NumeroAluno.NumTurma),
                                .MostraMorada = data.ComMorada
                    })

        rpt.AddSource(t)

        ' The global assessment source is attached only when that option was chosen, using the key
        ' and flag set by the branch above.
        If data.dtoReport.PrePrintConfis.ComAvaliacoesGlobais Then
            rpt.AddSourceToAvaliacaoGlobal(data.dtoReport.GetAvaliacaoGlobal(matr.Pk_Matricula, avaliacaoGlobal, containsAvaliacaoParAno))
        End If


        ' Pages accumulate on the button; nothing is published until DoFinalWork.
        Me.AddPage(rpt, _tipo)

    End Sub
#End Region

#End Region

#Region "RGPD"

    ''' <summary>
    ''' Registers the RGPD entity with the report's short and long names and starts an empty
    ''' guardian list for this run.
    ''' </summary>
    Private Sub SetDadosRGPD(entidadeUser As RGPD_LOG_Entidade)
        Me.RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
        _encEdus = New List(Of DTOEncEducacao)
    End Sub

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Builds log entities from the collected guardians as guardian items and records that the
        ' "Morada" field was shown.
        Me.RGPD_SaveLog(Global.InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.Enc_Educacao), {"Morada"}.ToList)
    End Sub

#End Region

    ''' <summary>
    ''' Clears earlier pages and output so each call yields one document for one enrolment, using
    ''' the caller's session and options; it runs synchronously, so PDF is ready on return.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        Me.ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        _pkTurma = idTurma

        SetDadosRGPD(dtoR.GetEntidadeUtilizador)

        _showWarning = False
        ' Communications always print exactly one enrolment. The caller's flag is restored
        ' afterwards.
        Dim todosAlunosOriginal As Boolean = dtoR.PrePrintConfis.TodosAlunos
        ' Finally restores the caller's flag even if printing throws.
        dtoR.PrePrintConfis.TodosAlunos = False

        ' The options passed with this call are used.
        Try
            Imprime(idMatricula, idTurma, {idMatricula}.ToList, dtoR.PrePrintConfis, False, dtoR)
        Finally
            dtoR.PrePrintConfis.TodosAlunos = todosAlunosOriginal
        End Try
    End Sub

End Class


''' <summary>
''' Variant of EB056 that switches parameters off and uses its own caption and tooltip.
''' </summary>
Public Class EB056b
    Inherits EB056
    Public Sub New()
        ComParametros = False
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB056b")
        ButtonToolTip = "Registo de Avaliação (Sem parâmetros)"
    End Sub
End Class

''' <summary>
''' Interim variant without parameters: its dialog omits global assessments, the later
''' DominiosNotas, Alinea and the blank separator sheet.
''' </summary>
Public Class EB056c
    Inherits EB056a

    Public Sub New()
        ComParametros = False
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB056c")
        ButtonToolTip = "Registo de Avaliação (Avaliações Intercalares, sem parâmetros)"
    End Sub

    Public Overrides Sub OpenOptions()
        PrePrint.Open(AddressOf Imprime, {If(Vars.SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession.AnoLectivo.Inteiro), PrePrint.Opcao.DominiosNotas, PrePrint.Opcao.AvaliacaoQualitativa), PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.NumeroAluno, PrePrint.Opcao.ImprimeNivelAno, PrePrint.Opcao.ComMorada})
    End Sub
End Class
