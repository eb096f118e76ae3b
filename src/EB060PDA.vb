' Builds a per-student assessment record PDF for the three levels listed in NiveisEnsino, reached
' through PrintComunicacoes. That method clears earlier pages and output and takes the session
' from the DTOReport. It then starts a fresh guardian list through SetDadosRGPD, falls back to
' default print options when none were set, and passes one enrolment to ImprimeMapa. ImprimeMapa
' gathers the period or moment, attendance totals, team appraisal, student data and guardian data
' into an EB060 report and adds it as a page. The publish step then stores the bytes that PDF
' returns, and when addresses are printed the guardians gathered during the build are written to
' the data-protection log.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core.Web
Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico
Imports i9.Services.AtividadesExtra
Imports i9.Services.AtividadesExtra.Services
Imports InovarServices
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.DALDTOs
Imports InovarServices.Semestres
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared

Public Class EB060PDA
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

#Region "CONSTRUTOR"

    ''' <summary>
    ''' The caption comes from PrintHelper using the type name and the report code, and a click runs
    ''' the parameterless Print.
    ''' </summary>
    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB060PDA")
        ButtonToolTip = "Registo de avaliação (Pré e 1º Ciclo) com faltas, classificação e PDAs"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

#End Region    ' CONSTRUTOR

#Region "PROPRIEDADES"
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long name reuses the tooltip text set in the constructor, so changing one
            ' changes the other.
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Passes ButtonText, which the constructor already built with this helper, back
            ' through the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            ' Stays Nothing until PrintComunicacoes publishes, and is reset to Nothing at the
            ' start of each such run.
            Return _pdf
        End Get
    End Property

#End Region

#Region "VARIÁVEIS GLOBAIS"

    'Sessão do Utilizador
    Private _mysession As SessionHelper

    ''' <summary>
    ''' Decides whether the publish step sends the document; it starts as True and each Print or
    ''' PrintComunicacoes call overwrites it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Guardian records collected by ImprimeMapa for the data-protection log; SetDadosRGPD creates
    ''' the list, so it must run before ImprimeMapa adds to it.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' Cleared at the start of PrintComunicacoes, together with hiding the warning message.
    ''' </summary>
    Private _showWarning As Boolean

#End Region


#Region "NIVEIS DE ENSINO COMPATIVEIS"

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Dim listaNiveis As New List(Of NivelEnsino)
            listaNiveis.Add(NivelEnsino.PRÉESCOLAR)
            listaNiveis.Add(NivelEnsino.PRIMEIROCICLO)
            listaNiveis.Add(NivelEnsino.RecuperaçãodeAprendizagens)

            Return listaNiveis.ToArray()
        End Get

    End Property

#End Region

#Region "NECESSIDADE DE DADOS"

    Public ReadOnly Property NeededData() As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim valuesDict = New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value starts as False so that callers can index any key; only
            ' the five set below are requested.
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                valuesDict(value) = False
            Next
            valuesDict(ReportDataNeeded.Aluno) = True
            valuesDict(ReportDataNeeded.Alunos) = True
            valuesDict(ReportDataNeeded.Turma) = True
            valuesDict(ReportDataNeeded.AnoLectivo) = True
            valuesDict(ReportDataNeeded.TodasSituacoes) = True

            Return valuesDict
        End Get
    End Property

#End Region

#Region "PREENCHE PROPRIEDADES NECESSÁRIAS PARA A IMPRESSÃO"

    ''' <summary>
    ''' Print options; they stay Nothing until SetPreConfigs is called, and in that case
    ''' PrintComunicacoes installs a default.
    ''' </summary>
    Dim options As PrePrintDTO
    Private _dtoR As DTOReport

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

#End Region

#Region "AÇÃO DE IMPRESSÃO"

    ''' <summary>
    ''' Records the send flag before delegating to the parameterless Print.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()

    End Sub

    ''' <summary>
    ''' Builds one EB060 page for the enrolment pkmatricula and appends it with AddPage, relying on
    ''' _mysession and _encEdus already being set by PrintComunicacoes. The period comes from
    ''' periodo or, when momento is given, from the moment, which then replaces periodo for every
    ''' later lookup.
    ''' </summary>
    Private Sub ImprimeMapa(pkmatricula As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, periodo As Integer, fillPDA As Boolean, notasNosDominios As Boolean, mostraDominio As Boolean, carregaAverbamento As Boolean, comAvaliacoesGlobais As Boolean, impressaoContinua As Boolean, numeroAluno As Impressao.PreImpressao_NumeroAluno.NumeroAluno, comMorada As Boolean, comAlineas As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo, dtoR As DTOReport)
        Dim mat As New InovarDal.DALENSINOBASICO.Matricula(pkmatricula)

        Dim pdaService As New PDAsService
        Dim service As New TurmaServiceNovoLayout
        Dim cicloEnsino = service.DaNivelEnsinoTurma(mat.Fk_Turma)

        ' The class configuration decides whether lesson counts come from summaries, and the flag
        ' goes to both listing paths.
        Dim calculaAulasPelosSumarios As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(mat.Fk_Turma)

        Dim nomeperiodo As String
        nomeperiodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(mat.Fk_Turma, periodo)
        ' Example: periodo 2 gives True, so MostraTransita below is False whatever
        ' carregaAverbamento says; only periodo 3 lets the averbamento setting through.
        Dim ignoraTransita As Boolean = (periodo <> 3) ' desliga as menções qualitativas desde que não seja no ultimo semestre
        Dim dataInicial As DateTime
        Dim dataFinal As DateTime
        Dim data As New DataTable
        ' Without a moment, the dates come from the classic period list and the classic EB060
        ' listing is used.
        If (momento Is Nothing) Then
            Dim dados = InovarServices.EnsinoBasico.Impressao.Helper.BuildDatasPeriodos(periodo, UtilsNewLayout.DaListaDatasPeriodos, True)
            dataInicial = dados.DataInicio
            dataFinal = dados.DataTermo

            data = (New InovarServices.EnsinoBasico.Impressao.EB060).Listar(_mysession.AnoLectivo.Inteiro, mat.Fk_Turma, pkmatricula, periodo,
                                                             calculaAulasPelosSumarios, True, comAlineas)
        Else
            ' With a moment, the semester listing is used, and the name, period id, transition
            ' rule and date range all come from the moment.
            data = (New Semestres.Relatorios.EB060).Listar(_mysession.AnoLectivo.Inteiro, mat.Fk_Turma, pkmatricula, momento,
                                                           calculaAulasPelosSumarios, True, comAlineas)
            nomeperiodo = SemestresReportsHelper.GetNomeMomento(momento.Id)
            ' From here on periodo holds the moment id, and the assessment, team and
            ' global-assessment calls below receive that id.
            periodo = momento.Id
            ' Uses the moment's classic period, so a moment whose PeriodoClassico is 3 lets the
            ' transition mention through.
            ignoraTransita = (momento.PeriodoClassico <> 3) ' desliga as menções qualitativas desde que não seja no ultimo semestre

            dataInicial = momento.Inicio
            dataFinal = momento.Fim
        End If

        ' Receives the listing table, the date range and the column names for subject, descriptive
        ' summary, qualitative assessment and absence counts; it runs before the first-row totals
        ' are read below.
        Services.ConsultaService.GetAvaliacaoParaReports(data, mat.Fk_Aluno, _mysession.AnoLectivo.Inteiro, periodo,
                                                         dataInicial, dataFinal, True, "Disciplina", "SinteseDescritiva", "Avaliacao_Qualitativa",
                                                         "F_Justificadas", "F_InJustificadas", "F_Total")

        Dim equipa As EquipaPedagogicaSintese
        equipa = (New ProfessorService).DaEquipaPedagogicaSinteses(pkmatricula, periodo)

        Dim aluno As New IdentAluno(mat.Fk_Aluno)

        Dim anoMandatado As String = ""

        Dim turmaMandata As String = ""

        Dim turmaAluno As New InovarDal.DALENSINOBASICO.Turma(mat.Fk_Turma)

        ' For Fk_Nivel 1 to 4 the year label comes from the student's age on 31 December of the
        ' class's school year, not from the enrolment's year in class.
        If UiExtensions.IsIn(mat.Fk_Nivel, New Integer() {1, 2, 3, 4}) Then
            Dim idade As Integer = (New InovarServices.GLOBAL_.UtilService).CalculaIdade(aluno.Nascimento, New DateTime(turmaAluno.AnoLectivo, 12, 31))
            Dim idAno As Integer = 0
            ' Example: age 3 on that date maps to id 1 and age 4 maps to id 2; any other age, such
            ' as 2 or 5, maps to id 3.
            Select Case idade
                Case 3
                    idAno = 1
                Case 4
                    idAno = 2
                Case Else
                    idAno = 3
            End Select
            anoMandatado = New InovarDal.DALIDENT.NomeAnoEscolar(idAno).Designacao
        Else
            ' Other levels use the enrolment's year in class with the ordinal suffix appended.
            anoMandatado = New InovarDal.DALIDENT.NomeAnoEscolar(mat.Fk_AnoNaTurma).Designacao & "º Ano"
        End If

        turmaMandata = turmaAluno.Designacao

        Dim anoCompleto As New InovarDal.DALIDENT.NomeAnoEscolar(mat.Fk_Nivel)

        ' Holds flags per teaching level for the year's level; the PRÉESCOLAR entry decides
        ' whether Nivel is left blank.
        Dim pre_ As Dictionary(Of NivelEnsino, Boolean) = service.VerificaNivel(anoCompleto.Fk_NivelEnsino)

        Dim encEducacao As String = ""
        Dim moradaEE As String = ""
        Dim localidadeEE As String = ""
        Dim codigoPostalEE As String = ""

        Dim encEdu As DTOEncEducacao = (New InovarServices.EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacao(mat.Fk_EncarregadoEducacao)

        encEducacao = encEdu.Nome
        moradaEE = encEdu.Residencia
        ' The postal line joins CP4 and CP3 with a hyphen, then a space and the locality, so
        ' localidadeEE stays empty.
        codigoPostalEE = encEdu.CP4 & "-" & encEdu.CP3 & " " & encEdu.Localidade

        ' Each guardian is kept for SaveRGPDLog, which PrintComunicacoes calls only when addresses
        ' are printed.
        _encEdus.Add(encEdu)

        'DADOS DO AVERBAMENTO
        Dim transitaPara As String = ""
        Dim nroAlineas As Integer = 0
        Dim nroDadas As Integer = 0
        Dim nroAssistidas As Integer = 0
        Dim nroFaltasJust As Integer = 0
        Dim nroFaltasInJust As Integer = 0


        ' Lesson and absence totals come from the first row only; on an empty table every count
        ' stays 0 and transitaPara stays empty.
        If data.Rows.Count > 0 Then
            With data.Rows(0)
                transitaPara = .Try(Of String)("Alinea")
                nroAlineas = .Try(Of Integer)("A_Previstas", 0)
                nroDadas = .Try(Of Integer)("A_Dadas", 0)
                nroAssistidas = .Try(Of Integer)("A_Assistidas", 0)
                nroFaltasJust = .Try(Of Integer)("F_Justificadas", 0)
                nroFaltasInJust = .Try(Of Integer)("F_InJustificadas", 0)
            End With
        End If

        'LBLAULASDIAS
        Dim LBLAULADIAS As String = If(pdaService.PorDia(mat.Fk_Turma), "DIAS DE AULAS", "AULAS")

        ' The transition mention is always passed as Transita; MostraTransita below decides
        ' whether it is shown.
        Dim mencaoTransita As String = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(mat.Pk_Matricula, mat.Fk_Turma)

        ' Example: 2 justified and 3 unjustified absences give F_Total 5. NProcesso and
        ' NumeroAluno follow the same choice, showing either the process number or the class order
        ' number.
        Dim rep As New Relatorios.Alunos.EB060(New Relatorios.Alunos.EB060.Construtor() With {
                                                    .IDRelatorio = Me.NomeReduzidoRelatorio,
                                                    .A_Assistidas = nroAssistidas,
                                                    .A_Dadas = nroDadas,
                                                    .AulasOuDias = LBLAULADIAS,
                                                    .A_Previstas = nroAlineas,
                                                    .Alineas = transitaPara,
                                                    .Ano = anoMandatado,
                                                    .AnoLetivo = _mysession.AnoLectivo.Texto,
                                                    .ApreciacaoGlobal = equipa.ApreciacaoGlobal,
                                                    .CicloEnsino = cicloEnsino,
                                                    .CodigoPostalEE = codigoPostalEE,
                                                    .EncEducacao = encEducacao,
                                                    .F_Injustificadas = nroFaltasInJust,
                                                    .F_Justificadas = nroFaltasJust,
                                                    .F_Total = nroFaltasJust + nroFaltasInJust,
                                                    .LocalidadeEE = localidadeEE,
                                                    .MedidasApoio = equipa.MedidasApoio,
                                                    .MoradaEE = moradaEE,
                                                    .Nivel = If(pre_(NivelEnsino.PRÉESCOLAR), "", anoCompleto.Designacao),
                                                    .NomeAluno = aluno.Nome,
                                                    .NProcesso = If(numeroAluno = Impressao.PreImpressao_NumeroAluno.NumeroAluno.NumeroProcesso, CStr(aluno.NumeroProcesso), CStr(mat.NumeroOrdemTurma)),
                                                    .Periodo = nomeperiodo,
                                                    .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(turmaAluno.Fk_Ano),
                                                    .Turma = turmaMandata,
                                                    .Transita = mencaoTransita
                                                },
                                                New Relatorios.Alunos.EB060.Configuracao() With {
                                                    .MostraTransita = If(ignoraTransita, False, carregaAverbamento),
                                                    .Intercalar = False,
                                                    .PreenchePDA = fillPDA,
                                                    .MostraNotaDominio = notasNosDominios,
                                                    .MostraDominio = mostraDominio,
                                                    .AlunoDoPre = (anoCompleto.Fk_NivelEnsino = 1),
                                                    .MostraAvaliacaoGlobal = comAvaliacoesGlobais,
                                                    .DisciplinaNaMesmaPagina = Not impressaoContinua,
                                                    .NumeroAluno = If(numeroAluno = Impressao.PreImpressao_NumeroAluno.NumeroAluno.NumeroProcesso,
                                                                      Relatorios.Alunos.Enums.NumeroAluno.NumeroProcesso,
                                                                      Relatorios.Alunos.Enums.NumeroAluno.NumeroOrdemTurma),
                                                    .MostraMorada = comMorada
                                                }
                                                    )

        ' The main table feeds the body, and the global assessment comes from dtoR for the same
        ' enrolment and the periodo that a moment may have replaced.
        rep.AddSource(data)
        rep.AddSourceToAvaliacaoGlobal(dtoR.GetAvaliacaoGlobal(pkmatricula, periodo, False))

        Me.AddPage(rep, tipo, False)

        ' The table is disposed only after the page has been added.
        data.Dispose()

    End Sub


#End Region

#Region "RGPD"


    ''' <summary>
    ''' Besides setting the audit data, this replaces _encEdus with an empty list, so each run logs
    ''' only its own guardians.
    ''' </summary>
    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        MyBase.RGPD_SetDados(entidadeUser, Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio)
        _encEdus = New List(Of DTOEncEducacao)
    End Sub

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Logs access to the Morada field for the entities built from the collected guardians.
        MyBase.RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.Inovar), {"Morada"}.ToList)
    End Sub

#End Region

#Region "IAmReportComunicacoes"

    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Earlier pages and output are cleared so that a reused button does not merge runs.
        Me.ClearPages()

        Me._pdf = Nothing

        Me._send = send
        _mysession = dtoR.MySession
        ' Must run before ImprimeMapa, which adds to the list this call creates.
        Me.SetDadosRGPD(dtoR.GetEntidadeUtilizador)

        _showWarning = False
        Me.HideWarningMessage()

        If (options Is Nothing) Then
            Me.SetPreConfigs(New PrePrintDTO With {
                                .TodosAlunos = False
                            })
        End If

        ' fillPDA is always True on this path, and every other layout choice comes from options.
        Me.ImprimeMapa(idMatricula, options.Formato, options.Periodo, True, options.MostraNotaDoDominio, options.MostraDominio, options.ComAverbamentos,
                       options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.NumeroAluno, options.ComMorada, options.Alineas, options.Momento, dtoR)

        _pdf = Me.PublishWithFileName(Me._send, options, Me.NomeReduzidoRelatorio)

        ' Guardian data is logged only when addresses were printed.
        If options.ComMorada Then
            Me.SaveRGPDLog(_encEdus)
        End If
    End Sub

#End Region

End Class
