' Builds the interim assessment record as one report page per student enrolment, and publishes the
' pages as a single PDF or DOC. In the interactive path, Print loads the session, checks that a
' class is selected and opens a pre-print dialog, and that dialog calls Imprime back with the
' chosen options. The other path is PrintComunicacoes, which prints one enrolment with warnings
' suppressed. Both paths pass the interim-date check, call ImprimeMapa for each enrolment and end
' in Finish. SetDadosRGPD must run before ImprimeMapa, because it creates the guardian list that
' each page appends to and that Finish may log.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data

Public Class EB060a
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

    ''' <summary>
    ''' Set from SessionHelper in Print or from the DTOReport in PrintComunicacoes; ImprimeMapa and
    ''' the checks read the class, school year and class configuration from it.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Starts True and is passed to PublishWithFileName in Finish; Print(send) and
    ''' PrintComunicacoes overwrite it before printing.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Stays Nothing until SetDadosRGPD creates it, so ImprimeMapa, which adds to it, would fail if
    ''' it ran first.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' True on the interactive path and False in PrintComunicacoes, where it suppresses every MyMsg
    ''' warning.
    ''' </summary>
    Private _showWarning As Boolean
    Private options As PrePrintDTO

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The certification-aware button label is computed once here; NomeReduzidoRelatorio later
        ' passes this label back through the same helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB060a")
        ButtonToolTip = "Registo de Avaliação (Avaliações Intercalares)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Also serves as the report ID on each page and as the file name given to
            ' PublishWithFileName.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the publish flag and then runs the interactive flow; Finish reads the flag only after
    ''' the dialog's callback completes.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report button is offered for Ciclo1 and Ciclo2.
            Return {NivelEnsino.Ciclo1, NivelEnsino.Ciclo2}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum value is first set to False so callers can index any key without a
            ' missing-key error; then only the five needed entries become True.
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each en As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                dict(en) = False
            Next
            dict(ReportDataNeeded.Aluno) = True
            dict(ReportDataNeeded.Alunos) = True
            dict(ReportDataNeeded.Turma) = True
            dict(ReportDataNeeded.AnoLectivo) = True
            dict(ReportDataNeeded.TodasSituacoes) = True
            Return dict
        End Get
    End Property

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    ''' <summary>
    ''' Publishes the click message, enables warnings, loads the session and resets the
    ''' data-protection state. It stops with a warning when FK_Turma is 0. Otherwise it opens the
    ''' options dialog, and the dialog hands the chosen options to Imprime.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        _showWarning = True
        _mysession = SessionHelper.GetFromSession()
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())

        If _mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The first option chooses the semester form of the interim-date field when the school
        ' uses semesters in the current school year.
        PrePrint.Open(AddressOf Imprime,
                  If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro), PrePrint.Opcao.Data_PreImpressao_Intercalar_Semestres, PrePrint.Opcao.Data_PreImpressao_Intercalar),
                  PrePrint.Opcao.TodosAlunos,
                  PrePrint.Opcao.ComAvaliacoesGlobais,
                  PrePrint.Opcao.PDF_DOC,
                  PrePrint.Opcao.ImpressaoContinua,
                  PrePrint.Opcao.NumeroAluno,
                  PrePrint.Opcao.ComMorada,
                  PrePrint.Opcao.FolhaEmBrancoSeparar)
    End Sub

    ''' <summary>
    ''' Returns False only when the class has no interim date for the chosen period and no interim
    ''' moment was picked either. Picking a MomentoIntercalar therefore skips the date requirement.
    ''' The warning appears only when _showWarning is on.
    ''' </summary>
    Private Function ChecktemDataIntercalar(idTurma As Integer, options As PrePrintDTO) As Boolean

        If Not AnoLectivoService.HasDataIntercalar(options.Periodo, idTurma) AndAlso options.MomentoIntercalar Is Nothing Then
            If _showWarning Then
                MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do " + Resources.Lang.Periodo.ToLower() + " não está definida.")
            End If
            Return False
        End If


        Return True
    End Function

    Private Sub Imprime(options As PrePrintDTO)
        ' The interim-date check comes first, so a missing date stops printing before any
        ' enrolment is read.
        If Not ChecktemDataIntercalar(_mysession.Report.FK_Turma, options) Then
            Return
        End If
        ' When printing selected students only, at least one enrolment must be selected in the
        ' session.
        If Not options.TodosAlunos AndAlso _mysession.Report.Matriculas.Count = 0 Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return
        End If


        If options.TodosAlunos Then
            ' All-students mode prints the class's enrolments with Confirmada or Transferido
            ' status, ordered by student name, one page each.
            For Each dto As DTOAlunoDaTurmaEDisciplina In (From x In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaListaAlunosTurma(_mysession.Report.FK_Turma, {SituacaoMatricula.Confirmada, SituacaoMatricula.Transferido}) Order By x.NomeAluno)
                ImprimeMapa(dto.FK_Matricula, options.Formato, options.Periodo, options.ImpressaoContinua, options.NumeroAluno, options.ComAvaliacoesGlobais, options.ComMorada, options.MomentoIntercalar)
            Next
        Else
            If _mysession.Report.Matriculas.Count > 0 Then
                ' Only the dictionary keys are used, as enrolment IDs; the values are ignored.
                For Each m As KeyValuePair(Of Integer, Integer) In _mysession.Report.Matriculas
                    ImprimeMapa(m.Key, options.Formato, options.Periodo, options.ImpressaoContinua, options.NumeroAluno, options.ComAvaliacoesGlobais, options.ComMorada, options.MomentoIntercalar)
                Next

            End If
        End If

        If Not _showWarning Then
            HideWarningMessage()
        End If

        ' Publishing happens once, after all pages are added, so the whole run ends up in a single
        ' document.
        Finish(options)

    End Sub

    ''' <summary>
    ''' Adds one enrolment's page to the document. It gathers attendance and subject data, the
    ''' teaching team's synthesis, the student, the class and the guardian, then builds the report
    ''' with the chosen display options.
    ''' </summary>
    Private Sub ImprimeMapa(pkMatricula As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, periodo As Integer, impressaoContinua As Boolean, numeroAluno As PreImpressao_NumeroAluno.NumeroAluno, comAvaliacoesGlobais As Boolean, comMorada As Boolean, momentoIntercalar As OrganizacaoPeriodo)

        Dim mat As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim nomeCiclo = (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaNivelEnsinoTurma(mat.Fk_Turma)
        ' The class configuration decides whether lesson counts come from lesson summaries, and
        ' that flag is passed to the data query.
        Dim aulasPorSumarios As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(mat.Fk_Turma)
        Dim strPeriodo As String = $"{periodo.ToStringPeriodo(False)} Intercalar"

        Dim apreciacaoGlobal As String = ""
        Dim medidasApoio As String = ""
        Dim dt As New DataTable

        ' With no interim moment, the data and the team synthesis are queried by term period. With
        ' a moment, the semester query and the synthesis use the moment's Id.
        If momentoIntercalar Is Nothing Then
            dt = New InovarServices.EnsinoBasico.Impressao.EB060().ListarA(mat.Fk_Turma, pkMatricula, mat.Fk_Nivel, periodo, aulasPorSumarios, True)
            Dim equipa = New InovarServices.EnsinoBasico.ProfessorService().DaEquipaPedagogicaSintesesIntercalar(pkMatricula, periodo)
            medidasApoio = equipa.MedidasApoio
            apreciacaoGlobal = equipa.ApreciacaoGlobal
        Else
            dt = New InovarServices.Semestres.Relatorios.EB060a().ListarA(mat.Fk_Turma, pkMatricula, mat.Fk_Nivel, aulasPorSumarios, True, momentoIntercalar)
            Dim equipa = New InovarServices.EnsinoBasico.ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, momentoIntercalar.Id)
            medidasApoio = equipa.MedidasApoio
            apreciacaoGlobal = equipa.ApreciacaoGlobal
            ' From here on periodo holds the moment's Id, so the global-evaluation query at the
            ' end receives the moment rather than the term.
            periodo = momentoIntercalar.Id
            strPeriodo = SemestresReportsHelper.GetNomeMomento(momentoIntercalar.Id)
        End If

        Dim dto = (New InovarServices.GLOBAL_.AlunoService).GetIdentificacaoSimples(mat.Fk_Aluno)
        Dim anoAluno As New NomeAnoEscolar(mat.Fk_AnoNaTurma)
        Dim strAno = ""
        Dim turma = ""
        Dim turmaOBJ = New InovarDal.DALENSINOBASICO.Turma(mat.Fk_Turma)
        Dim nivel As NomeAnoEscolar
        Dim encEducacao = ""
        Dim moradaEE = ""
        Dim locEE = ""
        Dim codePostalEE = ""


        ' For levels 1 to 4, the year label comes from the student's age on 31 December of the
        ' class's school year. Age 3 gives 1, age 4 gives 2, and any other age gives 3.
        If {1, 2, 3, 4}.Contains(mat.Fk_Nivel) Then

            Dim aluStuff = New IdentAluno(mat.Fk_Aluno)
            Dim idade = (New InovarServices.GLOBAL_.UtilService).CalculaIdade(aluStuff.Nascimento, New Date(turmaOBJ.AnoLectivo, 12, 31))
            Dim ano As Integer = 0

            Select Case idade
                Case 3 : ano = 1
                Case 4 : ano = 2
                Case Else : ano = 3
            End Select

            Dim nomeAno As New NomeAnoEscolar(ano)
            strAno = nomeAno.Designacao

        Else
            ' Other levels use the enrolment's year in the class with "º Ano" appended.
            strAno = New NomeAnoEscolar(mat.Fk_AnoNaTurma).Designacao + "º Ano"
        End If

        turma = turmaOBJ.Designacao
        nivel = New NomeAnoEscolar(mat.Fk_Nivel)

        Dim dtoEnc = (New InovarServices.EnsinoBasico.MatriculaService).DaDadosEncarregadoEducacao(mat.Fk_EncarregadoEducacao)
        encEducacao = dtoEnc.Nome
        moradaEE = dtoEnc.Residencia
        ' CP4 "1000", CP3 "123" and locality "X" join as "1000-123 X".
        codePostalEE = dtoEnc.CP4 + "-" + dtoEnc.CP3 + " " + dtoEnc.Localidade

        ' Every printed guardian is recorded, but Finish writes the data-protection log only when
        ' addresses were printed.
        _encEdus.Add(dtoEnc)

        Dim alineas As String = ""
        Dim aPrevistas As Integer = 0
        Dim aDadas = 0
        Dim aAssistidas = 0
        Dim fJ = 0
        Dim fIJ = 0

        ' Attendance totals and the Alinea text come from the first row only; with no rows they
        ' stay at 0 and an empty string.
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                alineas = dt.Rows(0).Try("Alinea")
                aPrevistas = dt.Rows(0).Try("A_Previstas", 0)
                aDadas = dt.Rows(0).Try("A_Dadas", 0)
                aAssistidas = dt.Rows(0).Try("A_Assistidas", 0)
                fJ = dt.Rows(0).Try("F_Justificadas", 0)
                fIJ = dt.Rows(0).Try("F_InJustificadas", 0)
            End With
        End If
        ' The attendance heading reads "DIAS DE AULAS" when PorDia is true for the class, and
        ' "AULAS" otherwise.
        Dim re = If((New InovarServices.EnsinoBasico.PDAsService).PorDia(mat.Fk_Turma), "DIAS DE AULAS", "AULAS")
        ' NProcesso shows the process number or the class order number, depending on the numbering
        ' option. F_Total adds justified and unjustified absences, so 2 and 3 give 5. Subjects
        ' stay on the same page only when continuous printing is off.
        Dim rEb60 As New Relatorios.Alunos.EB060(New Relatorios.Alunos.EB060.Construtor With {.IDRelatorio = NomeReduzidoRelatorio,
                                                           .A_Assistidas = CStr(aAssistidas),
                                                           .A_Dadas = CStr(aDadas),
                                                           .A_Previstas = CStr(aPrevistas),
                                                           .Alineas = alineas,
                                                           .AulasOuDias = re,
                                                           .Ano = strAno,
                                                           .AnoLetivo = _mysession.AnoLectivo.Texto,
                                                           .ApreciacaoGlobal = apreciacaoGlobal,
                                                           .CicloEnsino = nomeCiclo,
                                                           .CodigoPostalEE = codePostalEE,
                                                           .EncEducacao = encEducacao,
                                                           .F_Injustificadas = CStr(fIJ),
                                                           .F_Justificadas = CStr(fJ),
                                                           .F_Total = CStr(fJ + fIJ),
                                                           .LocalidadeEE = locEE,
                                                           .MedidasApoio = medidasApoio,
                                                           .MoradaEE = moradaEE,
                                                           .Nivel = nivel.Designacao,
                                                           .NomeAluno = dto.Nome,
                                                           .NProcesso = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, CStr(dto.Processo), CStr(mat.NumeroOrdemTurma)),
                                                           .Periodo = strPeriodo,
                                                           .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(turmaOBJ.Fk_Ano),
                                                           .Turma = turma},
                                                       New Relatorios.Alunos.EB060.Configuracao With {.MostraAvaliacaoGlobal = comAvaliacoesGlobais,
                                                      .MostraTransita = False,
                                                      .Intercalar = True,
                                                      .AlunoDoPre = False,
                                                         .DisciplinaNaMesmaPagina = Not impressaoContinua,
                                                         .NumeroAluno = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.Inoirsa, Relatorios.Alunos.Enums.NumeroAluno.NIAA),
                                                          .MostraMorada = comMorada}
                                                       )
        rEb60.AddSource(dt)
        If comAvaliacoesGlobais Then
            ' The last argument is True only for the term-based path, meaning no interim moment
            ' was given.
            rEb60.AddSourceToAvaliacaoGlobal(New DTOReport().GetAvaliacaoGlobal(pkMatricula, periodo, momentoIntercalar Is Nothing))
        End If
        ' The page is appended to the button's page list, which Finish publishes.
        Me.AddPage(rEb60, tipo, False)
        dt.Dispose()
    End Sub

    Private Sub Finish(options As PrePrintDTO)
        ' The published bytes are kept in _pdf, where the PDF property exposes them to callers.
        _pdf = Me.PublishWithFileName(_send, options, NomeReduzidoRelatorio)
        ' The log is written only when addresses were printed, because only then was the
        ' guardians' "Morada" shown.
        If options.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub

    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        ' Records the user's entity under the short and long report names combined, and starts a
        ' fresh guardian list for this run.
        Me.RGPD_SetDados(entidadeUser, Me.NomeReduzidoRelatorio + " " + Me.NomeExtensoRelatorio)
        _encEdus = New List(Of DTOEncEducacao)
    End Sub

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Converts the collected guardians into data-protection entities of type
        ' EncarregadoEducacao and logs that the "Morada" field was exposed.
        Me.RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.EncarregadoEducacao), New List(Of String) From {"Morada"})
    End Sub

    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clears the pages and PDF of any previous run, so a reused instance publishes only this
        ' enrolment.
        ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        _showWarning = False
        If options Is Nothing Then
            SetPreConfigs(New PrePrintDTO With {.TodosAlunos = False})
        End If
        ' The check uses the session's FK_Turma and runs with warnings off, so a missing interim
        ' date just ends the call silently.
        If Not ChecktemDataIntercalar(_mysession.Report.FK_Turma, options) Then
            Return
        End If
        SetDadosRGPD(dtoR.GetEntidadeUtilizador())

        ' Prints only the given enrolment, using the stored or default options.
        ImprimeMapa(idMatricula, options.Formato, options.Periodo, options.ImpressaoContinua, options.NumeroAluno, options.ComAvaliacoesGlobais, options.ComMorada, options.MomentoIntercalar)
        Finish(options)
    End Sub



End Class
