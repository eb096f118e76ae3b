' Builds a descriptive assessment report (creche, pre-school and first cycle) with one page per
' enrolment, and publishes the pages as one document. There are two ways in. A click runs Print,
' which opens the PrePrint dialog; the dialog calls Imprime, which calls ImprimeMapa for each
' pupil and then Finish. PrintComunicacoes prints a single enrolment using a supplied DTOReport
' and the options stored by SetPreConfigs. The entry points fill the shared fields _mysession,
' _send, _showWarning and _encEdus before any page is built, and Finish reads them at the end.
Imports EnsinoBasico.Enumerados
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.Enumerados
Imports InovarMais.Core.Extensions.Data
Imports Relatorios.Alunos
Imports Relatorios.Common.Generic
Imports InovarAlunos.Enumerados

Public Class EB060b
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes

    ''' <summary>
    ''' Session snapshot set by Print or PrintComunicacoes; ImprimeMapa reads the school year,
    ''' report selection and class configuration from it.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Passed to PublishWithFileName in Finish; starts True and is overwritten by Print(send) and
    ''' PrintComunicacoes.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the document produced by the last Finish; PrintComunicacoes clears it first.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    ''' <summary>
    ''' Guardians gathered page by page for the data-protection log. SetDadosRGPD creates the list,
    ''' and ImprimeMapa adds to it, so SetDadosRGPD must run before any page is built.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' Source of the global evaluations. It is supplied by PrintComunicacoes, or created on first
    ''' use in ImprimeMapa and then reused by later pages.
    ''' </summary>
    Private _dtoR As DTOReport
    ''' <summary>
    ''' True on the interactive path and False on the communications path. It decides whether the
    ''' no-pupil warning is shown and whether Finish hides the warning message.
    ''' </summary>
    Private _showWarning As Boolean

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB060b")
        Me.ButtonToolTip = "Registo de avaliação descritiva (Creche, Pré e 1º Ciclo)"

        SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag and then runs the same interactive flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CRECHE, NivelEnsino.PRIMEIRO_CICLO_ENSINO_BASICO, NivelEnsino.PRE_ESCOLAR}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded member first gets False and only the five below are switched on, so
    ''' any other member is reported as not needed.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retDictionary As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each rdn As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retDictionary(rdn) = False
            Next

            retDictionary(ReportDataNeeded.Aluno) = True
            retDictionary(ReportDataNeeded.Alunos) = True
            retDictionary(ReportDataNeeded.Turma) = True
            retDictionary(ReportDataNeeded.AnoLectivo) = True
            retDictionary(ReportDataNeeded.TodasSituacoes) = True

            Return retDictionary
        End Get
    End Property
    ''' <summary>
    ''' Read only by PrintComunicacoes; the interactive path uses the PrePrintDTO the dialog passes
    ''' to Imprime.
    ''' </summary>
    Private options As PrePrintDTO

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
        Me._showWarning = True

        Me._mysession = SessionHelper.GetFromSession()
        Me.SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())
        ' FK_Turma 0 means no class is selected, so the user is warned and the dialog is never
        ' opened.
        If Me._mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Options offered in the dialog; schools using semesters get a moment chooser instead of a
        ' term chooser.
        Dim options As New List(Of Tuple(Of PrePrint.Opcao, Object()))
        options.AddRange({
                         If(Vars.SingularCases.EscolaUsaSemestres(Me._mysession.AnoLectivo.Inteiro),
                            Tuple.Create(PrePrint.Opcao.Momentos, New Object() {}),
                            Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})),
                         Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.PDAs, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.ComAvaliacoesGlobais, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.ImpressaoContinua, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.NumeroAluno, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.ComMorada, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.FolhaEmBrancoSeparar, New Object() {})
                         })
        ' The endorsement option is offered, preset to True, only when the class has first-cycle
        ' pupils and the current term is the third.
        If (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout) _
                       .VerificaAnoTurmaPelaTurma(Me._mysession.Report.FK_Turma)(NivelEnsino.PRIMEIRO_CICLO_ENSINO_BASICO) AndAlso Me._mysession.AnoLectivo.Periodo = 3 Then
            options.Add(Tuple.Create(PrePrint.Opcao.ComAverbamento, {CObj(True)}))
        End If

        ' The dialog calls Imprime back with the options the user picked.
        PrePrint.Open(AddressOf Imprime, options.ToArray)

    End Sub

    Private Sub Imprime(options As PrePrintDTO)

        ' Continues when all pupils are requested or at least one enrolment is selected; otherwise
        ' it falls through to the warning.
        If options.TodosAlunos OrElse Not options.TodosAlunos AndAlso Me._mysession.Report.Matriculas.Count > 0 Then
            If options.TodosAlunos Then
                ' Every Matriculado or Transferido pupil of the class is printed, ordered by name,
                ' one page each.
                For Each aluno In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout) _
                       .DaListaAlunosTurma(CInt(Me._mysession.Report.FK_Turma), {CInt(SituacaoAluno.Matriculado), CInt(SituacaoAluno.Transferido)}).OrderBy(Function(x) x.NomeAluno)

                    ImprimeMapa(aluno.FK_Matricula,
                                options.Formato,
                                options.Periodo,
                                options.PDAsPreenchidas,
                                options.ComAverbamentos,
                                options.ComAvaliacoesGlobais,
                                options.ImpressaoContinua,
                                options.NumeroAluno,
                                options.ComMorada,
                                options.Alineas,
                                options.Momento)
                Next

            ElseIf Me._mysession.Report.Matriculas.Count > 0 Then
                ' The dictionary keys are enrolment ids, and each becomes one page.
                For Each di In Me._mysession.Report.Matriculas
                    ImprimeMapa(di.Key,
                                options.Formato,
                                options.Periodo,
                                options.PDAsPreenchidas,
                                options.ComAverbamentos,
                                options.ComAvaliacoesGlobais,
                                options.ImpressaoContinua,
                                options.NumeroAluno,
                                options.ComMorada,
                                options.Alineas,
                                options.Momento)
                Next
            End If

            ' Called once, after all pages are added, so they are published together.
            Me.Finish(options)
        Else
            ' On the communications path _showWarning is False, so nothing is shown and Finish is
            ' not called.
            If Me._showWarning Then MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno) : Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Collects every value for one enrolment, fills the report object and appends it as a page.
    ''' periodo may be replaced by the moment id, and later lookups use whichever value it holds.
    ''' </summary>
    Private Sub ImprimeMapa(pkMatricula As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, periodo As Integer, fillPDA As Boolean, carregaAverbamento As Boolean, mostraAvaliacoesGlobais As Boolean, impressaoContinua As Boolean, numeroAluno As PreImpressao_NumeroAluno.NumeroAluno, comMorada As Boolean, comAlienas As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo)
        Dim dalMatricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim s_Ciclo As String = (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaNivelEnsinoTurma(dalMatricula.Fk_Turma)
        Dim hasCalculoAulas As Boolean = Me._mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(dalMatricula.Fk_Turma)

        ' Classic term or semester name; replaced by the moment name when a moment is given.
        Dim s_Periodo As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dalMatricula.Fk_Turma, periodo)
        Dim dataInicio As DateTime
        Dim dataTermo As DateTime

        Dim dt As New DataTable

        ' Without a moment, the classic term number and its date range are used. With a moment
        ' (semester schools), periodo is overwritten with momento.Id, so the lookups below are keyed
        ' by the moment; the third-term check for MostraTransita uses the moment's classic term.
        If momento Is Nothing Then
            Dim datas = InovarServices.EnsinoBasico.Impressao.Helper.BuildDatasPeriodos(periodo, UtilsNewLayout.DaListaDatasPeriodos, True)
            dataInicio = datas.DataInicio
            dataTermo = datas.DataTermo
            dt = (New InovarServices.EnsinoBasico.Impressao.EB060).Listar(Me._mysession.AnoLectivo.Inteiro, dalMatricula.Fk_Turma, pkMatricula,
                                                           periodo, hasCalculoAulas, True, comAlienas)
        Else
            dt = (New Semestres.Relatorios.EB060).Listar(Me._mysession.AnoLectivo.Inteiro, dalMatricula.Fk_Turma, pkMatricula, momento, hasCalculoAulas, True, comAlienas)
            s_Periodo = SemestresReportsHelper.GetNomeMomento(momento.Id)
            periodo = momento.Id
            Dim numeroPeriodoClassico = momento.PeriodoClassico
            dataInicio = momento.Inicio
            dataTermo = momento.Fim
        End If

        ' Merges the extra-activity evaluations for the same pupil, year, period and dates into
        ' dt, writing into the named columns.
        i9.Services.AtividadesExtra.Services.ConsultaService.GetAvaliacaoParaReports(dt, dalMatricula.Fk_Aluno, Me._mysession.AnoLectivo.Inteiro, periodo, dataInicio, dataTermo, True,
                                      "Disciplina",
                                      "SinteseDescritiva", "Avaliacao_Qualitativa",
                                      "F_Justificadas", "F_InJustificadas", "F_Total")

        ' Synthesis keyed by enrolment and periodo, which is the moment id on the semester path.
        Dim oEquipaPedagogicaSintese As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese = (New InovarServices.EnsinoBasico.ProfessorService).DaEquipaPedagogicaSinteses(pkMatricula, periodo)

        Dim dtoAlunoIdentSimples As DTOAlunoIdentSimples = (New GLOBAL_.AlunoService).GetIdentificacaoSimples(dalMatricula.Fk_Aluno)

        Dim dalTurma As New InovarDal.DALENSINOBASICO.Turma(dalMatricula.Fk_Turma)
        Dim dalProfTitular As New InovarDal.DALIDENT.Professor(dalTurma.Fk_ProfessorDirectorTurma)

        Dim dalAno As New InovarDal.DALIDENT.NomeAnoEscolar(dalMatricula.Fk_AnoNaTurma)
        Dim s_Ano As String = ""


        ' For levels 1 to 4 the year label comes from age on 31 December of AnoLectivo.Inteiro:
        ' age 3 gives 1, age 4 gives 2, and any other age, including under 3, gives 3. Example: a
        ' pupil born in June 2019 with Inteiro 2023 is 4, so NomeAnoEscolar(2) is used.
        If dalMatricula.Fk_Nivel.IsIn({1, 2, 3, 4}) Then
            Dim oIdentAluno As New InovarDal.DALIDENT.IdentAluno(dalMatricula.Fk_Aluno)
            Dim idade As Integer = (New GLOBAL_.UtilService).CalculaIdade(oIdentAluno.Nascimento, New DateTime(Me._mysession.AnoLectivo.Inteiro, 12, 31))
            Dim anoNaTurma As Integer = 0
            Select Case idade
                Case 3
                    anoNaTurma = 1
                Case 4
                    anoNaTurma = 2
                Case Else
                    anoNaTurma = 3
            End Select
            s_Ano = (New InovarDal.DALIDENT.NomeAnoEscolar(anoNaTurma)).Designacao
        Else
            ' For other levels the stored year in the class is used, with the ordinal suffix
            ' added.
            s_Ano = (New InovarDal.DALIDENT.NomeAnoEscolar(dalMatricula.Fk_AnoNaTurma)).Designacao & "º Ano"
        End If

        Dim s_Turma As String = dalTurma.Designacao

        Dim dtoEncEdu As DTOEncEducacao = (New MatriculaService).DaDadosEncarregadoEducacao(dalMatricula.Fk_EncarregadoEducacao)
        Dim s_EncEdu As String = dtoEncEdu.Nome
        Dim s_MoradaEE As String = dtoEncEdu.Residencia
        ' Postcode shown as CP4-CP3 followed by the locality.
        Dim s_CP_EE As String = dtoEncEdu.CP4 & "-" & dtoEncEdu.CP3 & " " & dtoEncEdu.Localidade
        ' Each guardian is collected whatever the address option; Finish logs them only when
        ' addresses were printed.
        Me._encEdus.Add(dtoEncEdu)

        Dim s_Alineas As String = ""

        Dim s_A_Previstas As String = ""
        Dim s_A_Dadas As String = ""
        Dim s_A_Assistidas As String = ""

        ' Lesson counts come only from the first row of dt and are filled only when PDAs are
        ' requested. A missing or zero count shows "-"; for example, A_Dadas 0 gives "-" and 12
        ' gives 12.
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                If fillPDA Then
                    s_A_Previstas = If(.Try("A_Previstas", 0) > 0, .Try("A_Previstas"), "-")
                    s_A_Dadas = If(.Try("A_Dadas", 0) > 0, .Try("A_Dadas"), "-")
                    s_A_Assistidas = If(.Try("A_Assistidas", 0) > 0, .Try("A_Assistidas"), "-")
                End If

                Dim int_F_Justificadas As Integer = .Try("F_Justificadas", 0)
                Dim int_F_InJustificadas As Integer = .Try("F_InJustificadas", 0)
            End With
        End If

        Dim s_Transita As String = (New MatriculasNovoLayoutService).ListarMencaoByIdMatricula(dalMatricula.Pk_Matricula, dalMatricula.Fk_Turma)

        ' The label switches to days when the class counts PDAs per day.
        Dim aulaOuDia As String = If((New PDAsService).PorDia(dalMatricula.Fk_Turma), "DIAS DE AULAS", "AULAS")

        ' NProcesso is the process number when that option is chosen, otherwise the class order
        ' number. MostraTransita needs classic term 3 and the endorsement option; for example, a
        ' moment whose PeriodoClassico is 3, with endorsements on, shows it.
        ' DisciplinaNaMesmaPagina is the reverse of continuous printing.
        Dim m_EB060b As New Relatorios.Alunos.EB060b(New Relatorios.Alunos.EB060b.Construtor With {
                                .IDRelatorio = Me.NomeReduzidoRelatorio,
                                .A_Assistidas = s_A_Assistidas,
                                .AulasOuDias = aulaOuDia,
                               .A_Dadas = s_A_Dadas,
                                .A_Previstas = s_A_Previstas,
                                .Alineas = s_Alineas,
                                .Ano = s_Ano,
                                .AnoLetivo = Me._mysession.AnoLectivo.Texto,
                                .CicloEnsino = s_Ciclo,
                                .CodigoPostalEE = s_CP_EE,
                                .EncEducacao = s_EncEdu,
                                .LocalidadeEE = "",
                                .MoradaEE = s_MoradaEE,
                                .NomeAluno = dtoAlunoIdentSimples.Nome,
                                .NProcesso = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, CStr(dtoAlunoIdentSimples.Processo), CStr(dalMatricula.NumeroOrdemTurma)),
                               .Periodo = s_Periodo,
                                .ProfessorTitular = dalProfTitular.Nome,
                               .TituloDocente = UtilService.GetDirectorDesignation(dalMatricula.Fk_Nivel),
                                .Transita = s_Transita,
                               .Turma = s_Turma,
                               .ApreciacaoGlobal = oEquipaPedagogicaSintese.ApreciacaoGlobal,
                                .MedidasApoio = oEquipaPedagogicaSintese.MedidasApoio
                            }, New Relatorios.Alunos.EB060b.Configuracao With {
                                .MostraAvaliacaoGlobal = mostraAvaliacoesGlobais,
                                .Intercalar = False,
                                .PreenchePDA = fillPDA,
                                .MostraTransita = If(If(momento Is Nothing, periodo, momento.PeriodoClassico) = 3, carregaAverbamento, False),
                                .DisciplinaNaMesmaPagina = Not impressaoContinua,
                                .NumeroAluno = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.NumeroOrdemTurma),
                               .MostraMorada = comMorada
                           })

        ' Created on first use on the interactive path and kept for the following pages.
        If Me._dtoR Is Nothing Then
            Me._dtoR = New DTOReport
        End If

        m_EB060b.AddSource(dt)
        ' Global evaluation keyed by the same periodo used above.
        m_EB060b.AddSourceToAvaliacaoGlobal(Me._dtoR.GetAvaliacaoGlobal(pkMatricula, periodo, False))

        ' The page is appended to the accumulated document; dt is disposed only after being added
        ' as a source.
        MyBase.AddPage(m_EB060b, tipo, False)
        dt.Dispose()
    End Sub

    Private Sub Finish(options As PrePrintDTO)
        ' Only the communications path hides the warning message.
        If (Not Me._showWarning) Then HideWarningMessage()
        ' Publishes all pages added since the last clear under the short report name.
        Me._pdf = MyBase.PublishWithFileName(Me._send, options, Me.NomeReduzidoRelatorio)
        ' The log is written only when addresses were printed, and it records the "Morada" field
        ' for the collected guardians.
        If (options.ComMorada) Then Me.SaveRGPDLog(Me._encEdus)
    End Sub

#Region " RGPD "

    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        ' Registers the user entity with a description made of both report names, then starts a
        ' fresh guardian list.
        Me.RGPD_SetDados(entidadeUser, Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio)
        Me._encEdus = New List(Of DTOEncEducacao)
    End Sub

    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        ' Converts the guardians into log entities of type Encarregado_Educacao.
        Me.RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.Encarregado_Educacao), {"Morada"}.ToList)
    End Sub

#End Region

#Region " COMUNICACOES "

    ''' <summary>
    ''' Prints a single enrolment without the dialog, using the session and global-evaluation source
    ''' from dtoR.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clears earlier pages and output so a previous run does not leak into this document.
        Me.ClearPages()
        Me._pdf = Nothing
        Me._dtoR = dtoR
        Me._send = send

        Me._mysession = dtoR.MySession

        Me.SetDadosRGPD(dtoR.GetEntidadeUtilizador())
        Me._showWarning = False

        If Me.options Is Nothing Then Me.SetPreConfigs(New PrePrintDTO With {
                                                .TodosAlunos = False
                                            })

        Me.ImprimeMapa(idMatricula,
                    Me.options.Formato,
                    Me.options.Periodo,
                    Me.options.PDAsPreenchidas,
                    Me.options.ComAverbamentos,
                    Me.options.ComAvaliacoesGlobais,
                    Me.options.ImpressaoContinua,
                    Me.options.NumeroAluno,
                    Me.options.ComMorada,
                    Me.options.Alineas, Me.options.Momento)
        ' Publishes the single page, and writes the log when addresses were printed.
        Me.Finish(Me.options)
    End Sub

#End Region

End Class
