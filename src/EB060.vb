' Builds the EB060 evaluation record (absences, classifications, overall assessment) for one or
' more students of the selected turma and publishes it as a document. The interactive path is
' Print, which opens PrePrint, then Imprime, which calls ImprimeMapa once per enrolment. The
' communications path is PrintComunicacoes, which calls ImprimeMapa directly for one enrolment.
' Each ImprimeMapa call adds one page set through AddPage, and PublishWithFileName then turns the
' accumulated pages into the PDF. Guardian data gathered along the way is kept in _encEdus so that
' an RGPD log can be saved when addresses are printed.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports Gizmox.WebGUI.Forms

Imports MembershipRolesProfiles.AzureAccessControlService
Imports MembershipRolesProfiles.DTO
Imports MembershipRolesProfiles.RGPD
Imports i9.Services
Imports System.IO
Imports Relatorios.Alunos
Imports InovarMais.Core.Shared
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarDal
Imports System.Web.UI.WebControls
Imports Relatorios.Alunos.ParametroAvaliacao
Imports i9.Services.AtividadesExtra
Imports i9.Services.AtividadesExtra.Services
Imports System.Web.UI
Imports System.Web

''' <summary>
''' Report button that serves both the interactive print menu and the communications flow, sharing
''' session, options and RGPD state between them.
''' </summary>
Public Class EB060
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

    Private _mysession As SessionHelper
    ''' <summary>
    ''' Passed to PublishWithFileName. It defaults to True and is overwritten by either public entry
    ''' point before publishing.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Guardian DTOs collected by ImprimeMapa, one per printed enrolment. The list is recreated in
    ''' SetDadosRGPD, so it must be initialised before ImprimeMapa adds to it.
    ''' </summary>
    Private _encEdus As List(Of InovarServices.DALDTOs.DTOEncEducacao)
    ''' <summary>
    ''' True on the interactive path and False on the communications path. It decides whether a
    ''' missing student selection raises a warning.
    ''' </summary>
    Private _showWarning As Boolean

    Private options As PrePrintDTO
    Private _dtoR As DTOReport

    Public Sub New()
        ' The caption carries the certification suffix supplied by PrintHelper.
        ' NomeReduzidoRelatorio reapplies the same helper to this caption.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB060")
        Me.ButtonToolTip = "Registo de avaliação (Creche, Pré e 1º Ciclo) com faltas e classificação"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' Store the flag before running the interactive flow, because Imprime later reads _send
        ' when it publishes.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Education levels this report is offered for, mixing numeric casts with one named
            ' member of NivelEnsino.
            Return {CType(22, InovarServices.EnsinoBasico.NivelEnsino),
                    InovarServices.EnsinoBasico.NivelEnsino.Primeiro,
                    CType(2, InovarServices.EnsinoBasico.NivelEnsino),
                    CType(60, InovarServices.EnsinoBasico.NivelEnsino)}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Start every ReportDataNeeded value at False so that only the entries switched on
            ' below are requested.
            For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(e) = False
            Next

            res(ReportDataNeeded.Aluno) = True
            res(ReportDataNeeded.Alunos) = True
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.AnoLectivo) = True
            res(ReportDataNeeded.TodasSituacoes) = True

            Return res
        End Get
    End Property

    ''' <summary>
    ''' Options stored here persist on the instance. PrintComunicacoes uses them, or creates
    ''' defaults when none were set.
    ''' </summary>
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private Sub Print()

        ' The click notification is published before any validation, so it is sent even when the
        ' method exits early.
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        _showWarning = True

        ' Refresh the session on each click. ImprimeMapa and Imprime read turma, enrolments and
        ' school year from it.
        _mysession = SessionHelper.GetFromSession()
        _dtoR = New DTOReport

        ' Set up RGPD data first, which also resets _encEdus, so guardians from an earlier run are
        ' not logged again.
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())

        'Verifico se tem turma selecionada
        If _mysession.Report.FK_Turma = 0 Then
            ' Without a turma nothing can be listed, so the method stops before the options dialog
            ' opens.
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Options shown in the pre-print dialog. The first entry is Momentos when the school uses
        ' semesters for this year, and Periodo otherwise. That choice decides whether
        ' options.Momento is filled for ImprimeMapa.
        Dim tupleList = {
            If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro),
               Tuple.Create(PrePrint.Opcao.Momentos, New Object() {}),
               Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})),
            Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(PrePrint.Opcao.DominiosNotas, New Object() {}),
            Tuple.Create(PrePrint.Opcao.PDAs, New Object() {}),
            Tuple.Create(PrePrint.Opcao.ComAvaliacoesGlobais, New Object() {}),
            Tuple.Create(PrePrint.Opcao.ImpressaoContinua, New Object() {}),
            Tuple.Create(PrePrint.Opcao.NumeroAluno, New Object() {}),
            Tuple.Create(PrePrint.Opcao.ComMorada, New Object() {}),
            Tuple.Create(PrePrint.Opcao.Alinea, New Object() {}),
            Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {})
        }.ToList()

        ' The averbamento option is offered only when the turma checks as Primeiro and the session
        ' is in period 3, and it is passed preset to True.
        If New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(_mysession.Report.FK_Turma)(InovarServices.EnsinoBasico.NivelEnsino.Primeiro) Then
            Select Case _mysession.AnoLectivo.Periodo
                Case 3
                    tupleList.Add(Tuple.Create(PrePrint.Opcao.ComAverbamento, New Object() {True}))
            End Select
        End If

        ' Imprime runs as the dialog's callback with the chosen options, so the rest of the flow
        ' happens after the user confirms.
        PrePrint.Open(AddressOf Imprime, tupleList.ToArray())

    End Sub

#Region "Preprint Events"

    Private Sub Imprime(options As PrePrintDTO)
        ' If all students is not chosen and no enrolment is selected, only the warning branch
        ' runs. Nothing is printed and no PDF is published.
        If Not options.TodosAlunos AndAlso _mysession.Report.Matriculas.Count = 0 Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
        Else
            If options.TodosAlunos Then
                ' All students: the turma list is filtered by the values {1, 8} and ordered by
                ' name, so pages come out alphabetically.
                For Each aluno In New TurmaServiceNovoLayout().DaListaAlunosTurma(_mysession.Report.FK_Turma,
                                                                                {1, 8}).OrderBy(Function(x) x.NomeAluno)
                    ImprimeMapa(aluno.FK_Matricula,
                                options.Formato,
                                options.Periodo,
                                options.PDAsPreenchidas,
                                options.MostraNotaDoDominio,
                                options.MostraDominio,
                                options.ComAverbamentos,
                                options.ComAvaliacoesGlobais,
                                options.ImpressaoContinua,
                                options.NumeroAluno,
                                options.ComMorada,
                                options.Alineas,
                                options.Momento,
                                _dtoR)
                Next
            ElseIf _mysession.Report.Matriculas.Count > 0 Then
                ' Selected students: each dictionary key is the enrolment id passed as
                ' pkMatricula, and pages follow the dictionary's enumeration order.
                For Each kvp As KeyValuePair(Of Integer, Integer) In _mysession.Report.Matriculas
                    ImprimeMapa(kvp.Key,
                                options.Formato,
                                options.Periodo,
                                options.PDAsPreenchidas,
                                options.MostraNotaDoDominio,
                                options.MostraDominio,
                                options.ComAverbamentos,
                                options.ComAvaliacoesGlobais,
                                options.ImpressaoContinua,
                                options.NumeroAluno,
                                options.ComMorada,
                                options.Alineas,
                                options.Momento,
                                _dtoR)
                Next
            End If

            If Not _showWarning Then
                HideWarningMessage()
            End If

            ' Publish only after every student's pages were added, so a single document holds the
            ' whole batch.
            _pdf = PublishWithFileName(_send, options, Me.NomeReduzidoRelatorio)

            ' The RGPD log is written only when addresses were shown, covering every guardian
            ' gathered in the loop.
            If options.ComMorada Then
                SaveRGPDLog(_encEdus)
            End If

        End If
    End Sub

#End Region

    Private Sub ImprimeMapa(pkMatricula As Integer,
                            tipo As InovarMais.Core.Shared.DownloadContentType,
                            periodo As Integer,
                            fillPDA As Boolean,
                            notasNosDominios As Boolean,
                            mostraDominio As Boolean,
                            carregaAverbamento As Boolean,
                            comAvaliacoesGlobais As Boolean,
                            impressaoContinua As Boolean,
                            numeroAluno As PreImpressao_NumeroAluno.NumeroAluno,
                            comMorada As Boolean,
                            comAlineas As Boolean,
                            momento As IdentOrmModel.OrganizacaoPeriodo,
                            dtoR As DTOReport)

        ' Loads the enrolment. Its turma, student, level, guardian and ordem feed every lookup
        ' below.
        Dim db = New DALENSINOBASICO.Matricula(pkMatricula)
        Dim service = New InovarServices.EnsinoBasico.PDAsService
        Dim serviceTurma As New TurmaServiceNovoLayout
        Dim nivelEnsino As String = serviceTurma.DaNivelEnsinoTurma(db.Fk_Turma)
        ' Whether lessons are counted from summaries is passed into the listing query, which
        ' affects the lesson and absence figures.
        Dim contabilizaAula As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(db.Fk_Turma)
        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(db.Fk_Turma, periodo)
        ' Classic mode treats period 3 as the last one. In momento mode this value is replaced
        ' below by the momento's PeriodoClassico.
        Dim ultimoPeriodo As Boolean = periodo = 3

        Dim dataInicio, dataTermo As Date
        Dim dtb As New DataTable
        ' With no momento, the dates come from the classic period list and the classic EB060
        ' listing is used. Otherwise the semester listing runs, and periodo is replaced by
        ' momento.Id for all later lookups.
        If momento Is Nothing Then
            Dim dw As Impressao.DadosPeriodoParaPautas = Helper.BuildDatasPeriodos(periodo, UtilsNewLayout.DaListaDatasPeriodos(), True)

            dataInicio = dw.DataInicio
            dataTermo = dw.DataTermo
            dtb = New Impressao.EB060().Listar(_mysession.AnoLectivo.Inteiro, db.Fk_Turma, pkMatricula, periodo, contabilizaAula, True, comAlineas)
        Else
            dtb = New InovarServices.Semestres.Relatorios.EB060().Listar(_mysession.AnoLectivo.Inteiro, db.Fk_Turma, pkMatricula, momento, contabilizaAula, True, comAlineas)

            nomePeriodo = SemestresReportsHelper.GetNomeMomento(momento.Id)
            periodo = momento.Id
            ultimoPeriodo = momento.PeriodoClassico = 3
            dataInicio = momento.Inicio
            dataTermo = momento.Fim
        End If
        ' Fills evaluation and absence data into dtb, using the named columns and the date range
        ' chosen above.
        ConsultaService.GetAvaliacaoParaReports(dtb,
                                                db.Fk_Aluno,
                                                _mysession.AnoLectivo.Inteiro,
                                                periodo,
                                                dataInicio,
                                                dataTermo,
                                                True,
                                                "Disciplina",
                                                "SinteseDescritiva",
                                                "Avaliacao_Qualitativa",
                                                "F_Justificadas",
                                                "F_InJustificadas",
                                                "F_Total")

        Dim esinte As DALENSINOBASICO.EquipaPedagogicaSintese = New ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)
        Dim dbAluno As New DALIDENT.IdentAluno(db.Fk_Aluno)
        Dim ano As String = ""
        Dim nomeTurma As String = ""
        Dim turma As New DALENSINOBASICO.Turma(db.Fk_Turma)

        ' For levels 1 to 4, the year label comes from the student's age at 31 December of the
        ' turma's year. An age of 3 gives ordem 1, an age of 4 gives ordem 2, and any other age,
        ' including under 3, gives ordem 3.
        If UiExtensions.IsIn(db.Fk_Nivel, {1, 2, 3, 4}) Then
            Dim idade As Integer = New InovarServices.GLOBAL_.UtilService().CalculaIdade(dbAluno.Nascimento, New Date(turma.AnoLectivo, 12, 31))
            Dim ordemAno As Integer = 0
            Select Case idade
                Case 3
                    ordemAno = 1
                Case 4
                    ordemAno = 2
                Case Else
                    ordemAno = 3
            End Select
            Dim a = New DALIDENT.NomeAnoEscolar(ordemAno)
            ano = a.Designacao
        Else
            ' Other levels use the enrolment's year in the turma plus "º Ano". For example, a
            ' designation of "2" becomes "2º Ano".
            ano = New DALIDENT.NomeAnoEscolar(db.Fk_AnoNaTurma).Designacao & "º Ano"
        End If
        nomeTurma = turma.Designacao

        Dim nivel As New DALIDENT.NomeAnoEscolar(db.Fk_Nivel)
        ' The returned map is checked for Primeiro when filling Nivel. Primeiro turmas leave Nivel
        ' blank.
        Dim niveisEnsino = serviceTurma.VerificaNivel(nivel.Fk_NivelEnsino)

        Dim EE As String = ""
        Dim Morada As String = ""
        Dim Localidade As String = ""
        Dim codPostal As String = ""

        Dim dto = New MatriculaService().DaDadosEncarregadoEducacao(db.Fk_EncarregadoEducacao)
        EE = dto.Nome
        Morada = dto.Residencia
        ' The postcode is joined as CP4-CP3 followed by the locality. For example, "1000", "100"
        ' and "Lisboa" give "1000-100 Lisboa". Localidade itself stays empty and is passed as
        ' such.
        codPostal = dto.CP4 & "-" & dto.CP3 & " " & dto.Localidade

        ' Added on every call, even when addresses are not printed. The log step later decides
        ' whether the list is used.
        _encEdus.Add(dto)

        Dim alineas As String = ""
        Dim aulasPrevistas As Integer = 0
        Dim aulasDadas, aulasAssistidas As Integer
        Dim faltasJustificadas As Integer = 0
        Dim faltasIJ As Integer = 0

        ' Lesson and absence totals come only from the first row. An empty table leaves the counts
        ' at 0 and alineas at "".
        If dtb.Rows.Count > 0 Then
            With dtb.Rows(0)
                alineas = .Try("Alinea")
                aulasPrevistas = .Try("A_Previstas", 0)
                aulasDadas = .Try("A_Dadas", 0)
                aulasAssistidas = .Try("A_Assistidas", 0)
                faltasJustificadas = .Try("F_Justificadas", 0)
                faltasIJ = .Try("F_InJustificadas", 0)
            End With
        End If

        ' Label switches to "DIAS DE AULAS" when the PDA service reports the turma as counted by
        ' day.
        Dim paradigmaAula As String = If(service.PorDia(db.Fk_Turma), "DIAS DE AULAS", "AULAS")

        Dim transita = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(db.Pk_Matricula, db.Fk_Turma)

        ' F_Total is the sum of the two absence counts, for example 2 justified and 3 unjustified
        ' give 5. NProcesso and the NumeroAluno setting both follow the same rule: 0 selects the
        ' process number, and anything else selects the order number in the turma. MostraTransita
        ' is True only in the last period with averbamento requested.
        Dim rep = New Relatorios.Alunos.EB060(New Relatorios.Alunos.EB060.Construtor With {
                                .IDRelatorio = Me.NomeReduzidoRelatorio,
                                .A_Assistidas = aulasAssistidas,
                                .A_Dadas = aulasDadas,
                                .AulasOuDias = paradigmaAula,
                                .A_Previstas = aulasPrevistas,
                                .Alineas = alineas,
                                .Ano = ano,
                                .AnoLetivo = _mysession.AnoLectivo.Texto,
                                .ApreciacaoGlobal = esinte.ApreciacaoGlobal,
                                .CicloEnsino = nivelEnsino,
                                .CodigoPostalEE = codPostal,
                                .EncEducacao = EE,
                                .F_Injustificadas = faltasIJ,
                                .F_Justificadas = faltasJustificadas,
                                .F_Total = faltasJustificadas + faltasIJ,
                                .LocalidadeEE = Localidade,
                                .MedidasApoio = esinte.MedidasApoio,
                                .MoradaEE = Morada,
                                .Nivel = If(niveisEnsino(InovarServices.EnsinoBasico.NivelEnsino.Primeiro), "", nivel.Designacao),
                                .NomeAluno = dbAluno.Nome,
                                .NProcesso = If(CInt(numeroAluno) = 0, CStr(dbAluno.NumeroProcesso), CStr(db.NumeroOrdemTurma)),
                                .Periodo = nomePeriodo,
                                .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(turma.Fk_Ano),
                                .Turma = nomeTurma,
                                .Transita = transita
                            }, New Relatorios.Alunos.EB060.Configuracao With {
                                .MostraTransita = If(Not ultimoPeriodo, False, carregaAverbamento),
                                .Intercalar = False,
                                .PreenchePDA = fillPDA,
                                .MostraNotaDominio = notasNosDominios,
                                .MostraDominio = mostraDominio,
                                .AlunoDoPre = (nivel.Fk_NivelEnsino = 1),
                                .MostraAvaliacaoGlobal = comAvaliacoesGlobais,
                                .DisciplinaNaMesmaPagina = Not impressaoContinua,
                                .NumeroAluno = If(CInt(numeroAluno) = 0, Relatorios.Alunos.Enums.NumeroAluno.Número_de_processo, Relatorios.Alunos.Enums.NumeroAluno.Número_de_ordem_na_turma),
                                .MostraMorada = comMorada
                            })

        ' The table must be attached before AddPage so the report renders with this student's
        ' rows.
        rep.AddSource(dtb)
        ' Overall assessment is fetched per enrolment and the (possibly momento-based) period
        ' through the DTOReport passed in.
        rep.AddSourceToAvaliacaoGlobal(dtoR.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        AddPage(rep, tipo, False)

        ' dtb is disposed after AddPage, so the page must have taken what it needs by then.
        dtb.Dispose()

    End Sub

    Private Sub SetDadosRGPD(entidadeUser As RGPD_LOG_Entidade)
        ' The RGPD context label combines the short and long report names.
        RGPD_SetDados(entidadeUser, Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio)
        _encEdus = New List(Of InovarServices.DALDTOs.DTOEncEducacao)
    End Sub

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of InovarServices.DALDTOs.DTOEncEducacao))
        ' Only the "Morada" field is logged, for the guardians collected during this run.
        RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.EncEducacao), {"Morada"}.ToList)
    End Sub

    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clearing pages and the previous PDF keeps output from earlier calls on this instance out
        ' of this document.
        ClearPages()
        _pdf = Nothing
        _send = send

        ' The session comes from the caller's DTOReport rather than the live session, because
        ' ImprimeMapa reads it.
        _mysession = dtoR.MySession

        SetDadosRGPD(dtoR.GetEntidadeUtilizador())

        ' Warnings are off here, so no warning message is raised on this path.
        _showWarning = False
        HideWarningMessage()

        If options Is Nothing Then SetPreConfigs(New PrePrintDTO With {.TodosAlunos = False})

        ' Exactly one enrolment is printed, using the caller's DTOReport for the overall
        ' assessment.
        Me.ImprimeMapa(idMatricula,
                      options.Formato,
                      options.Periodo,
                      options.PDAsPreenchidas,
                      options.MostraNotaDoDominio,
                      options.MostraDominio,
                      options.ComAverbamentos,
                      options.ComAvaliacoesGlobais,
                      options.ImpressaoContinua,
                      options.NumeroAluno,
                      options.ComMorada,
                      options.Alineas,
                      options.Momento,
                      dtoR)
        ' Unlike Print, publishing here runs directly without the pre-print dialog, and the PDF is
        ' exposed through the PDF property.
        _pdf = PublishWithFileName(_send, options, Me.NomeReduzidoRelatorio)

        If options.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub
End Class
