' Builds the intermediate-assessment version of the descriptive-synthesis report for first- and
' second-cycle pupils, with the same two entry paths as EB061. The interactive Print fills
' _mysession, then opens the dialog whose callback Imprime(data) relies on that session.
' PrintComunicacoes takes session, options and DTOReport from its caller. Both paths refuse to
' print unless the period has an intermediate date or a semester intermediate moment is chosen.
' _showWarning stays on for the interactive path and off for the batch path, which fails silently.
' Pages go into one published file, and guardian addresses are logged when shown.
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.Semestres.Relatorios

Public Class EB061a
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

    ''' <summary>
    ''' Set by Print or PrintComunicacoes; Imprime(data) reads it, so the dialog callback depends on
    ''' Print having run first.
    ''' </summary>
    Dim _mysession As SessionHelper
    ''' <summary>
    ''' Created fresh per interactive run or supplied by PrintComunicacoes; it provides the
    ''' global-evaluation source for each page.
    ''' </summary>
    Dim _dtoR As DTOReport
    Dim _send As Boolean = True
    Dim _pdf As Byte()
    Private _encEdus As Generic.List(Of DTOEncEducacao)
    ''' <summary>
    ''' Preset options used only by PrintComunicacoes; the interactive path passes the dialog's DTO
    ''' instead.
    ''' </summary>
    Dim options As PrePrintDTO
    ''' <summary>
    ''' True on the interactive path and False on the batch path, so message boxes appear only for a
    ''' user.
    ''' </summary>
    Private _showWarning As Boolean

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB061a")
        ButtonToolTip = "Síntese Descritiva (Avaliações Intercalares)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.PrimeiroCiclo, NivelEnsino.SegundoCiclo}
        End Get
    End Property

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

    ''' <summary>
    ''' Rejects a missing class or enrolment through BadDataOn, resets the RGPD context, enables
    ''' warnings and opens the dialog that calls Imprime(data).
    ''' </summary>
    Private Sub Print()

        Dim baddata As New Dictionary(Of String, Boolean)

        _mysession = SessionHelper.GetFromSession
        baddata(MyMsg.MyWarnings.NaoSelecionouATurma.GetDescription) = _mysession.Report.FK_Turma = 0
        baddata(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription) = _mysession.Report.FK_Matricula = 0

        If Utils.BadDataOn(baddata) Then
            Exit Sub
        End If

        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador)
        _showWarning = True

        ' Schools using semesters are offered intermediate semester moments; the rest choose a
        ' period.
        Dim op As PrePrint.Opcao = If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro),
                                     PrePrint.Opcao.SemestresIntercalares, PrePrint.Opcao.Periodos)
        Dim optionsToShow As PrePrint.Opcao() = {PrePrint.Opcao.Data,
                                                       PrePrint.Opcao.PDF_DOC,
                                                       PrePrint.Opcao.ComAvaliacoesGlobais,
                                                       PrePrint.Opcao.ImpressaoContinua,
                                                       PrePrint.Opcao.ComMorada,
                                                       PrePrint.Opcao.FolhaEmBrancoSeparar
                                                   }
        ' Replaces Data at index 0 with the period or moment option, so Data is never offered.
        optionsToShow(0) = op

        PrePrint.Open(AddressOf Imprime, optionsToShow)

    End Sub

    ''' <summary>
    ''' Returns False only when the period has no intermediate date and no intermediate moment was
    ''' chosen, so choosing a semester moment bypasses the date check.
    ''' </summary>
    Private Function CheckTemDataIntercalar(idTurma As Integer, periodo As Integer, momentoIntercalar As InovarDal.IdentOrmModel.OrganizacaoPeriodo) As Boolean
        If Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(periodo, idTurma) AndAlso momentoIntercalar Is Nothing Then
            If _showWarning Then
                MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do período não está definida.")
            End If
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Shows the wait cursor for the run and restores it on every early exit and after publishing.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        If Not Me.CheckTemDataIntercalar(_mysession.Report.FK_Turma, data.Periodo, data.MomentoIntercalar) Then
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            Exit Sub
        End If

        Dim pkMatricula As Integer = _mysession.Report.FK_Matricula
        Dim pkTurma As Integer = _mysession.Report.FK_Turma

        ' A new DTOReport for each interactive run.
        _dtoR = New DTOReport

        ' Print already rejected an enrolment id of 0, so here this mainly catches a pupil id of
        ' 0.
        If UiExtensions.IsIn(0, _mysession.Report.FK_Aluno, _mysession.Report.FK_Matricula) Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            Exit Sub
        Else
            If _mysession.Report.Matriculas.Count > 1 Then
                ' Only the Key is used, as the enrolment id, together with the selected class.
                For Each kv As KeyValuePair(Of Integer, Integer) In _mysession.Report.Matriculas
                    Imprime(_mysession.Report.FK_Turma, kv.Key, data)
                Next
            Else
                Imprime(pkTurma, pkMatricula, data)
            End If

            ' Publishes once after all enrolments are rendered.
            Finish(data)

            Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
        End If

    End Sub

    Private Sub Finish(config As PrePrintDTO)
        _pdf = MyBase.PublishWithFileName(_send, config, NomeReduzidoRelatorio)

        If config.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub

    ''' <summary>
    ''' Renders one enrolment's intermediate page. It defaults to the period's intermediate
    ''' synthesis and a label made of the period text plus " Intercalar". When a semester moment is
    ''' set, the listing, label and synthesis text switch to that moment.
    ''' </summary>
    Private Sub Imprime(pkTurma As Integer, pkMatricula As Integer, data As PrePrintDTO)

        Dim sMat As New MatriculaService
        Dim sProfessores As New InovarServices.EnsinoBasico.ProfessorService
        Dim sTurmas As New InovarServices.EnsinoBasico.TurmaService
        Dim cicloEnsino As String = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)

        Dim Matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)
        Dim fkNivel As Integer = Matricula.Fk_Nivel

        Dim EquipaPedagogicaSintese As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintesesIntercalare = sProfessores.DaEquipaPedagogicaSintesesIntercalar(pkMatricula, data.Periodo)
        Dim MedidasApoio As String = EquipaPedagogicaSintese.MedidasApoio
        Dim ApreciacaoGlobal As String = EquipaPedagogicaSintese.ApreciacaoGlobal

        Dim UsaSumarios As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        Dim dt As DataTable = New DataTable
        Dim Periodo_Semestre As String = UiExtensions.ToStringPeriodo(data.Periodo, False) & " Intercalar"

        If data.MomentoIntercalar Is Nothing Then
            dt = (New InovarServices.EnsinoBasico.Impressao.EB061).ListarA(pkMatricula, fkNivel, data.Periodo, pkTurma, UsaSumarios, True)
        Else
            dt = (New InovarServices.Semestres.Relatorios.EB061a).ListarA(pkMatricula, fkNivel, data.MomentoIntercalar, pkTurma, UsaSumarios, True)
            Periodo_Semestre = SemestresReportsHelper.GetNomeMomento(data.MomentoIntercalar.Id)
            ' On the moment path, measures and appreciation come from the regular synthesis keyed
            ' by the moment id, replacing the intermediate-synthesis values read above.
            Dim es As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese = sProfessores.DaEquipaPedagogicaSinteses(pkMatricula, data.MomentoIntercalar.Id)
            MedidasApoio = es.MedidasApoio
            ApreciacaoGlobal = es.ApreciacaoGlobal
        End If

        Dim nomeAluno As String = New AlunoService().ListarNomeAluno(Matricula.Fk_Aluno)
        Dim encarregado As DTOEncEducacao = sMat.DaDadosEncarregadoEducacao(Matricula.Fk_EncarregadoEducacao)
        Dim encarregadoEducacao As String = encarregado.Nome
        Dim moradaEE As String = encarregado.Residencia
        Dim codigoPostalEE As String = encarregado.CP4 & "-" & encarregado.CP3 & " " & encarregado.Localidade

        ' Always collected; written to the log only when ComMorada is set.
        _encEdus.Add(encarregado)

        Dim Alinea As String = ""
        Dim aulasPrevistas As Integer = 0
        Dim aulasDadas As Integer = 0
        Dim aulasAssistidas As Integer = 0
        Dim faltasJustificadas As Integer = 0
        Dim faltasInjustificadas As Integer = 0

        ' Totals come from row 0 only; an empty table keeps zeros and an empty alínea.
        If dt.Rows.Count > 0 Then
            With dt.Rows(0)
                Alinea = .Try("Alinea")
                aulasPrevistas = .Try("APrevistas", 0)
                aulasDadas = .Try("ADadas", 0)
                aulasAssistidas = .Try("AAssistidas", 0)
                faltasJustificadas = .Try("FJustificadas", 0)
                faltasInjustificadas = .Try("FInjustificadas", 0)
            End With
        End If

        Dim porDia As Boolean = New PDAsService().PorDia(pkTurma)


        ' Day-based classes use the masculine "dias" labels; lesson-based ones use the feminine
        ' "aulas" labels.
        Dim AulasOuDias As String = If(porDia, "DIAS DE AULAS", "AULAS")
        Dim AulasOuDiasPrevistas As String = If(porDia, "Previstos", "Previstas")
        Dim AulasOuDiasDadas As String = If(porDia, "Dados", "Dadas")
        Dim AulasOuDiasAssistidas As String = If(porDia, "Assistidos", "Assistidas") 'AAssistidas


        Dim anoAluno As String = InovarServices.EnsinoBasico.Impressao.EB061.DaAnoAluno(Matricula)

        ' Same report class as EB061, but Intercalar is True, and the year text gets " ano"
        ' appended when missing: "3º" becomes "3º ano", while "3º ano" stays unchanged.
        Dim rel As Relatorios.Alunos.EB061 = New Relatorios.Alunos.EB061(
            New Relatorios.Alunos.EB061.Construtor With {
                        .IDRelatorio = NomeReduzidoRelatorio,
                        .EncEducacao = encarregadoEducacao,
                        .MoradaEE = moradaEE,
                        .LocalidadeEE = "",
                        .AulasOuDias = AulasOuDias,
                        .AulasOuDiasAssistidas = AulasOuDiasAssistidas,
                        .AulasOuDiasDadas = AulasOuDiasDadas,
                        .AulasOuDiasPrevistas = AulasOuDiasPrevistas,
                        .CodigoPostalEE = codigoPostalEE,
                        .CicloEnsino = cicloEnsino,
                        .Ano = If(anoAluno.Contains("ano"), anoAluno, anoAluno & " ano"), ' CONCATENA COM SIGLA "ANO" PQ A FACE FINAL NAO TRAZ 
                        .Turma = sTurmas.DaDesignacaoTurma(pkTurma),
                        .AnoLetivo = _mysession.AnoLectivo.Texto,
                        .Periodo = Periodo_Semestre,
                        .NomeAluno = nomeAluno,
                        .MedidasApoio = If(MedidasApoio Is Nothing, "", MedidasApoio),
                        .ApreciacaoGlobal = If(ApreciacaoGlobal Is Nothing, "", ApreciacaoGlobal),
                        .Alineas = Alinea,
                        .APrevistas = aulasPrevistas,
                        .ADadas = aulasDadas,
                        .AAssistidas = aulasAssistidas,
                        .FJustificadas = faltasJustificadas,
                        .FInjustificadas = faltasInjustificadas,
                        .FTotal = (faltasJustificadas + faltasInjustificadas),
                        .TituloDocente = UtilService.GetDirectorDesignation(fkNivel)
                    },
                    New Relatorios.Alunos.EB061.Configuracao With {
                        .Intercalar = True,
                        .MostraAvaliacaoGlobal = data.ComAvaliacoesGlobais,
                        .DisciplinaNaMesmaPagina = Not data.ImpressaoContinua,
                        .MostraMorada = data.ComMorada
                    }
                )

        rel.AddSource(dt)

        ' The period path asks for the global evaluation with True; the moment path uses the
        ' moment id with False.
        If data.ComAvaliacoesGlobais Then
            If data.MomentoIntercalar Is Nothing Then
                rel.AddSourceToAvaliacaoGlobal(_dtoR.GetAvaliacaoGlobal(pkMatricula, data.Periodo, True))
            Else
                rel.AddSourceToAvaliacaoGlobal(_dtoR.GetAvaliacaoGlobal(pkMatricula, data.MomentoIntercalar.Id, False))
            End If
        End If


        AddPage(rel, data.Formato, False)

    End Sub

    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        MyBase.RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
        _encEdus = New Generic.List(Of DTOEncEducacao)
    End Sub

    ''' <summary>
    ''' Turns the collected guardians into pupil entities and records that the "Morada" field was
    ''' shown.
    ''' </summary>
    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        MyBase.RGPD_SaveLog(
                InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, InovarMais.Core.Shared.BdItem.Alunos),
                {"Morada"}.ToList
            )
    End Sub

    ''' <summary>
    ''' Batch entry point: clears earlier output, validates the ids, silences warnings, checks the
    ''' intermediate date, then renders and publishes one page.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _pdf = Nothing

        _send = send
        _mysession = dtoR.MySession
        _dtoR = dtoR


        Dim baddata As New Dictionary(Of String, Boolean)
        baddata(MyMsg.MyWarnings.NaoSelecionouATurma.GetDescription) = idTurma = 0
        baddata(MyMsg.MyWarnings.NaoSelecionouOAluno.GetDescription) = idMatricula = 0

        If Utils.BadDataOn(baddata) Then
            Exit Sub
        End If

        ' Set before the date check so CheckTemDataIntercalar returns False without a message box.
        _showWarning = False

        If Me.options Is Nothing Then SetPreConfigs(New PrePrintDTO With {.TodosAlunos = False})

        ' Without an intermediate date or moment the method returns before RGPD setup, leaving
        ' _pdf as Nothing.
        If Not Me.CheckTemDataIntercalar(idTurma, options.Periodo, options.MomentoIntercalar) Then
            Exit Sub
        End If

        SetDadosRGPD(dtoR.GetEntidadeUtilizador)

        Imprime(idTurma, idMatricula, options)
        Finish(Me.options)
    End Sub

End Class
