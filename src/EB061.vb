' Builds the descriptive-synthesis report button for pre-school and first-cycle pupils, rendering
' one report page per enrolment and publishing all pages as a single output. There are two entry
' paths. The button click runs Print, whose pre-print dialog calls back into Imprime. External
' callers use PrintComunicacoes with a DTOReport and preset options. Both paths go through
' ImprimeMapa for each page, then publish once and store the bytes in _pdf. Guardians shown on the
' pages are collected in _encEdus and written to the RGPD log only when the address option is on.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres.Relatorios


Public Class EB061
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes


    ''' <summary>
    ''' Assigned only by PrintComunicacoes; Print and Imprime declare locals with the same name that
    ''' shadow this field and read the session from SessionHelper.GetFromSession instead.
    ''' </summary>
    Dim _mysession As SessionHelper
    Private _dtoR As DTOReport
    ''' <summary>
    ''' Passed to PublishWithFileName; Print(send) and PrintComunicacoes overwrite it, while a plain
    ''' button click keeps whatever value was last set (True initially).
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' VB names are case-insensitive, so _pDF elsewhere in the class is this same field holding the
    ''' last published bytes.
    ''' </summary>
    Dim _pdf As Byte()
    Dim _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Dim _ip, _vista As String
    ''' <summary>
    ''' Receives one guardian per rendered page; reset at the start of each run so the RGPD log
    ''' covers only that run's pages.
    ''' </summary>
    Private _encEdus As Generic.List(Of DTOEncEducacao)


    ''' <summary>
    ''' Preset options used only by PrintComunicacoes; the dialog path passes its own PrePrintDTO
    ''' into Imprime, which shadows this field.
    ''' </summary>
    Private options As PrePrintDTO

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pDF
        End Get
    End Property


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property


    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on every read; used as the page's report ID, the
            ' published file name and part of the RGPD view name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.JardimInfancia, NivelEnsino.PrimeiroCiclo}
        End Get
    End Property

    ''' <summary>
    ''' Seeds every ReportDataNeeded value with False so each enum member is present as a key, then
    ''' flags only Turma, Aluno, AnoLectivo and TodasSituacoes as required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                ret(item) = False
            Next

            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Aluno) = True
            ret(ReportDataNeeded.AnoLectivo) = True
            ret(ReportDataNeeded.TodasSituacoes) = True

            Return ret
        End Get
    End Property

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB061")
        ButtonToolTip = "Síntese descritiva (Creche, Pré e 1º Ciclo)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Interactive entry point: rejects a missing class, captures the RGPD context, then opens the
    ''' pre-print dialog whose confirmation runs Imprime.
    ''' </summary>
    Private Sub Print()

        Dim _mysession As SessionHelper = SessionHelper.GetFromSession


        ' A class id of 0 means no class is selected; stop before any RGPD state is touched.
        If _mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        ' Fresh guardian list so addresses from a previous run are not logged again.
        _encEdus = New Generic.List(Of DTOEncEducacao)
        MyBase.RGPD_SetDados(_entUtilizador, _vista)

        Dim op As PrePrint.Opcao = If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro),
                                     PrePrint.Opcao.Semestres, PrePrint.Opcao.Periodos)
        Dim optionsToShow As PrePrint.Opcao() = {PrePrint.Opcao.Data,
                                                    PrePrint.Opcao.TodosAlunos,
                                                    PrePrint.Opcao.PDF_DOC,
                                                    PrePrint.Opcao.ComAvaliacoesGlobais,
                                                    PrePrint.Opcao.ImpressaoContinua,
                                                    PrePrint.Opcao.ComMorada,
                                                    PrePrint.Opcao.Alinea,
                                                    PrePrint.Opcao.FolhaEmBrancoSeparar
                                                }

        ' Overwrites the Data entry at index 0 with the period or semester choice, so Data itself
        ' never reaches the dialog.
        optionsToShow(0) = op

        PrePrint.Open(AddressOf Imprime, optionsToShow)
    End Sub

    ''' <summary>
    ''' Picks which enrolments to render: the whole class ordered by pupil name, several selected
    ''' enrolments, or the single selected one. It then publishes every accumulated page once.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO)

        Dim _mysession As SessionHelper = SessionHelper.GetFromSession

        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication


        ' Computed once per run and passed to every page, since all pages belong to the same
        ' class.
        Dim UsaSumarios As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(_mysession.Report.FK_Turma)

        If options.TodosAlunos Then
            ' This branch skips the pupil/enrolment check below, so it works with only a class
            ' selected.
            For Each Alu As DTOAlunoDaTurmaEDisciplina In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaListaAlunosTurma(_mysession.Report.FK_Turma, False).OrderBy(Function(x) x.NomeAluno)
                ImprimeMapa(Alu.PK_Aluno, Alu.FK_Matricula, _mysession.Report.FK_Turma, options.Formato, options.Periodo, options.ComAverbamentos, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.ComMorada, options.Alineas, options.Momento, appHelper.Escola.Acores, UsaSumarios, _mysession.AnoLectivo.Texto)
            Next
        ElseIf UiExtensions.IsIn(0, _mysession.Report.FK_Aluno, _mysession.Report.FK_Matricula) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        Else
            If _mysession.Report.Matriculas.Count > 1 Then
                ' Each pair's Key is passed as the enrolment and its Value as the pupil, matching
                ' ImprimeMapa's parameter order.
                For Each kv As KeyValuePair(Of Integer, Integer) In _mysession.Report.Matriculas
                    ImprimeMapa(kv.Value, kv.Key, _mysession.Report.FK_Turma, options.Formato, options.Periodo, options.ComAverbamentos, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.ComMorada, options.Alineas, options.Momento, appHelper.Escola.Acores, UsaSumarios, _mysession.AnoLectivo.Texto)
                Next
            Else
                ImprimeMapa(_mysession.Report.FK_Aluno,
                                _mysession.Report.FK_Matricula,
                                _mysession.Report.FK_Turma,
                                options.Formato,
                                options.Periodo,
                                options.ComAverbamentos,
                                options.ComAvaliacoesGlobais,
                                options.ImpressaoContinua,
                                options.ComMorada,
                                options.Alineas,
                                options.Momento,
                                appHelper.Escola.Acores,
                                UsaSumarios,
                                _mysession.AnoLectivo.Texto
                            )
            End If
        End If

        ' Runs after the loop so one file holds every page added by ImprimeMapa.
        _pDF = MyBase.PublishWithFileName(_send, options, NomeReduzidoRelatorio)

        If options.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If

    End Sub

    ''' <summary>
    ''' Renders one enrolment's page. Attendance totals and alíneas come from the first row of the
    ''' listing. The synthesis text comes from the pedagogical team. The guardian data also feeds
    ''' the RGPD list. Pages are only added here; the caller publishes them.
    ''' </summary>
    Private Sub ImprimeMapa(pkAluno As Integer,
                            pkMatricula As Integer,
                            pkTurma As Integer,
                            tipo As InovarMais.Core.Shared.DownloadContentType,
                            periodo As Integer,
                            comAverbamento As Boolean,
                            comAvaliacoesGlobais As Boolean,
                            impressaoContinua As Boolean,
                            comMorada As Boolean,
                            comAlineas As Boolean,
                            momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                            EscolaAcores As Boolean,
                            UsaSumarios As Boolean,
                            AnoLectivoTexto As String)

        Dim sMat As New MatriculaService
        Dim sProfessores As New InovarServices.EnsinoBasico.ProfessorService
        Dim sTurmas As New InovarServices.EnsinoBasico.TurmaService
        Dim cicloEnsino As String = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)

        Dim Matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim Periodo_Semestre As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, periodo)

        Dim _dt As DataTable = New DataTable
        ' Without a semester moment the period listing is used; with one, the semester listing is
        ' used and periodo is replaced by the moment id.
        If momento Is Nothing Then
            _dt = (New InovarServices.EnsinoBasico.Impressao.EB061).Listar(pkMatricula, periodo, pkTurma, UsaSumarios, EscolaAcores, False, True, comAlineas)
        Else
            _dt = (New InovarServices.Semestres.Relatorios.EB061).Listar(pkMatricula, momento, pkTurma, UsaSumarios, EscolaAcores, False, True, comAlineas)
            Periodo_Semestre = SemestresReportsHelper.GetNomeMomento(momento.Id)
            ' Later lookups (pedagogical team synthesis, global evaluation) receive this replaced
            ' value, so on the semester path they are keyed by the moment id.
            periodo = momento.Id
        End If


        Dim EquipaPedagogicaSintese As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese = sProfessores.DaEquipaPedagogicaSinteses(Matricula.Pk_Matricula, periodo)
        Dim nomeAluno As String = New InovarServices.EnsinoBasico.AlunoService().ListarNomeAluno(Matricula.Fk_Aluno)
        Dim encarregado As DTOEncEducacao = sMat.DaDadosEncarregadoEducacao(Matricula.Fk_EncarregadoEducacao)
        Dim encarregadoEducacao As String = encarregado.Nome
        Dim moradaEE As String = encarregado.Residencia
        ' Joined as CP4-CP3 Localidade; for example, CP4 "4700", CP3 "123" and Localidade "Braga"
        ' give "4700-123 Braga".
        Dim codigoPostalEE As String = encarregado.CP4 & "-" & encarregado.CP3 & " " & encarregado.Localidade

        ' Collected even when the address is hidden; the caller only writes the log when ComMorada
        ' is set.
        _encEdus.Add(encarregado)

        Dim Alinea As String = ""
        Dim aulasPrevistas As Integer = 0
        Dim aulasDadas As Integer = 0
        Dim aulasAssistidas As Integer = 0
        Dim faltasJustificadas As Integer = 0
        Dim faltasInjustificadas As Integer = 0

        ' Only row 0 is read for totals; an empty table leaves every count at 0 and the alínea
        ' empty, and missing columns fall back to the Try defaults.
        If _dt.Rows.Count > 0 Then
            With _dt.Rows(0)
                Alinea = .Try("Alinea")
                aulasPrevistas = .Try("APrevistas", 0)
                aulasDadas = .Try("ADadas", 0)
                aulasAssistidas = .Try("AAssistidas", 0)
                faltasJustificadas = .Try("FJustificadas", 0)
                faltasInjustificadas = .Try("FInjustificadas", 0)
            End With
        End If


        ' When the class counts by day, labels switch to the masculine "dias" wording; otherwise
        ' the feminine "aulas" wording is used.
        Dim porDia As Boolean = New PDAsService().PorDia(pkTurma)


        Dim AulasOuDias As String = If(porDia, "DIAS DE AULAS", "AULAS")
        Dim AulasOuDiasPrevistas As String = If(porDia, "Previstos", "Previstas")
        Dim AulasOuDiasDadas As String = If(porDia, "Dados", "Dadas")
        Dim AulasOuDiasAssistidas As String = If(porDia, "Assistidos", "Assistidas") 'AAssistidas


        Dim anoAluno As String = InovarServices.EnsinoBasico.Impressao.EB061.DaAnoAluno(Matricula)
        ' FTotal is the sum of both absence counts, e.g. 3 justified plus 2 unjustified gives 5;
        ' DisciplinaNaMesmaPagina is the inverse of continuous printing, and Intercalar is always
        ' False here.
        Dim rel As Relatorios.Alunos.EB061 = New Relatorios.Alunos.EB061(
            New Relatorios.Alunos.EB061.Construtor With {
                .IDRelatorio = NomeReduzidoRelatorio,
                .EncEducacao = encarregadoEducacao,
                .AulasOuDias = AulasOuDias,
                .AulasOuDiasAssistidas = AulasOuDiasAssistidas,
                .AulasOuDiasDadas = AulasOuDiasDadas,
                .AulasOuDiasPrevistas = AulasOuDiasPrevistas,
                .MoradaEE = moradaEE,
                .LocalidadeEE = "",
                .CodigoPostalEE = codigoPostalEE,
                .CicloEnsino = cicloEnsino,
                .Ano = anoAluno,
                .Turma = sTurmas.DaDesignacaoTurma(pkTurma),
                .AnoLetivo = AnoLectivoTexto,
                .Periodo = Periodo_Semestre,
                .NomeAluno = nomeAluno,
                .MedidasApoio = EquipaPedagogicaSintese.MedidasApoio,
                .ApreciacaoGlobal = EquipaPedagogicaSintese.ApreciacaoGlobal,
                .Alineas = Alinea,
                .APrevistas = aulasPrevistas,
                .ADadas = aulasDadas,
                .AAssistidas = aulasAssistidas,
                .FJustificadas = faltasJustificadas,
                .FInjustificadas = faltasInjustificadas,
                .FTotal = (faltasJustificadas + faltasInjustificadas),
                .TituloDocente = UtilService.GetDirectorDesignation(Matricula.Fk_Nivel)
            },
            New Relatorios.Alunos.EB061.Configuracao With {
                .Intercalar = False,
                .MostraAvaliacaoGlobal = comAvaliacoesGlobais,
                .DisciplinaNaMesmaPagina = Not impressaoContinua,
                .MostraMorada = comMorada
            }
        )

        rel.AddSource(_dt)

        ' Passes False as the last argument, where the intercalar variant passes True for its
        ' period path.
        If comAvaliacoesGlobais Then rel.AddSourceToAvaliacaoGlobal(New DTOReport().GetAvaliacaoGlobal(pkMatricula, periodo, False))

        AddPage(rel, tipo, False)

        _dt.Dispose()

    End Sub

    ''' <summary>
    ''' Non-interactive entry point: clears earlier pages and bytes so a reused button does not
    ''' republish them, validates the ids, prints one page and publishes.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _pDF = Nothing

        _send = send
        _mysession = dtoR.MySession
        _dtoR = dtoR


        Dim baddata As New Dictionary(Of String, Boolean)
        baddata(MyMsg.MyWarnings.NaoSelecionouATurma.GetDescription) = idTurma = 0
        baddata(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription) = idMatricula = 0

        ' BadDataOn decides from the flags; any True entry stops the run before pages or RGPD
        ' state change.
        If Utils.BadDataOn(baddata) Then
            Exit Sub
        End If

        If Me.options Is Nothing Then SetPreConfigs(New PrePrintDTO With {.TodosAlunos = False})

        SetDadosRGPD(dtoR.GetEntidadeUtilizador)

        Dim UsaSumarios As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(idTurma)
        ' Output format is fixed to PDF and the Açores flag to False on this path, whatever the
        ' school setting.
        ImprimeMapa(idAluno, idMatricula, idTurma, InovarMais.Core.Shared.DownloadContentType.PDF, options.Periodo, options.ComAverbamentos, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.ComMorada, options.Alineas, options.Momento, False, UsaSumarios, _mysession.AnoLectivo.Texto)


        Finish(Me.options)
    End Sub

    Private Sub Finish(config As PrePrintDTO)
        _pDF = MyBase.PublishWithFileName(_send, config, NomeReduzidoRelatorio)

        If config.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub


#Region "RGPD"

    ''' <summary>
    ''' Sets the RGPD view name the same way Print does and resets the guardian list.
    ''' </summary>
    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        MyBase.RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
        _encEdus = New Generic.List(Of DTOEncEducacao)
    End Sub


    ''' <summary>
    ''' Skips logging when no guardian was collected; otherwise only the "Morada" field is recorded
    ''' for the guardians' pupil entities.
    ''' </summary>
    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        If encEdus.HasItems Then
            MyBase.RGPD_SaveLog(
                    InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.Alunos),
                    {"Morada"}.ToList
                )
        End If
    End Sub

#End Region

End Class
