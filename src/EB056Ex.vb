' Builds an exam assessment record with one report page per student enrolment, then publishes the
' pages and keeps the bytes in PDF. In the interactive path, Print checks that a class is selected
' and opens the pre-print dialog. The dialog calls Imprime, which runs PrintMassiveData in an
' ASyncTask and then DoFinalWork. PrintComunicacoes prints a single enrolment synchronously and
' skips the dialog. Both paths must call SetDadosRGPD before ImprimeMapa, because that call
' creates the guardian list that ImprimeMapa fills and DoFinalWork logs.
Imports Relatorios.Alunos
Imports InovarServices
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports MembershipRolesProfiles.RGPD
Public Class EB056Ex
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis
    Implements IAmReportComunicacoes

    ''' <summary>
    ''' Session snapshot taken by Print or PrintComunicacoes. Print reads the report selection and
    ''' the school year from it.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Passed to PublishWithFileName. It defaults to True and is overwritten by Print(send) and by
    ''' PrintComunicacoes.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Guardians whose data went into the pages. SetDadosRGPD recreates it, ImprimeMapa appends to
    ''' it, and DoFinalWork logs it. It stays Nothing until SetDadosRGPD runs.
    ''' </summary>
    Private _encEdus As List(Of DALDTOs.DTOEncEducacao)
    ''' <summary>
    ''' PrintComunicacoes clears this flag, and nothing in this class sets it back to True.
    ''' </summary>
    Private _showWarning As Boolean = True
    ''' <summary>
    ''' Stored by SetPreConfigs. PrintComunicacoes fills it only while it is still Nothing, so the
    ''' first configuration stored is kept.
    ''' </summary>
    Private options As PrePrintDTO
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' ButtonText already holds the certified name set in the constructor, and it is passed
            ' through the same helper again.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Sets the publish flag and then follows the interactive path, so the pre-print dialog still
    ''' opens.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Ensino_Basico_1_Ciclo, NivelEnsino.Pre_Escolar, NivelEnsino.Ensino_Basico_2_Ciclo, NivelEnsino.Ensino_Basico_3_Ciclo, NivelEnsino.CEF_Vocacional, NivelEnsino.Ensino_Secundario, NivelEnsino.TEIP}
        End Get
    End Property


    ''' <summary>
    ''' Every enum value starts at False so that each one has a key, and then the five values this
    ''' report reads are switched on.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                data(item) = False
            Next
            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.AnoLectivo) = True
            data(ReportDataNeeded.Aluno) = True
            data(ReportDataNeeded.Alunos) = True
            data(ReportDataNeeded.TodasSituacoes) = True
            Return data
        End Get
    End Property

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB056Ex")
        ButtonToolTip = "Registo de Avaliação (Exame)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
        _mysession = SessionHelper.GetFromSession()
        ' Runs before the selection check, so the guardian list is reset even when printing stops
        ' early.
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())
        ' Stops only when there is neither a single class nor a list of classes.
        If _mysession.Report.FK_Turma = 0 AndAlso _mysession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        Dim opcoes As PrePrint.Opcao() = {PrePrint.Opcao.Data, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.DominiosNotas, PrePrint.Opcao.ComParametros, PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.NumeroAluno, PrePrint.Opcao.ImprimeNivelAno, PrePrint.Opcao.ComMorada, PrePrint.Opcao.FolhaEmBrancoSeparar}
        ' Replaces the first option slot with Semestre for schools that use semesters and with
        ' Periodo otherwise, so the dialog asks for the matching kind of term.
        opcoes(0) = If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro), PrePrint.Opcao.Semestre, PrePrint.Opcao.Periodo)
        PrePrint.Open(AddressOf Imprime, opcoes)
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        ' Wraps the dialog choices in a DTOReport and asks for progress display, so this path
        ' always goes through ASyncTask.
        Dim dto As New DTOReport With {.PrePrintConfis = data}
        Imprime(dto, True)
    End Sub

    Private Sub Imprime(ByVal obj As DTOReport, comProgress As Boolean)
        If (Not obj.PrePrintConfis.TodosAlunos) AndAlso obj.MySession.Report.Matriculas.Count = 0 Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return
        End If
        If Not comProgress Then
            PrintMassiveData(obj)
            DoFinalWork(obj)
        Else
            Dim aSyncTask As New ASyncTask(300)
            ' Runs PrintMassiveData in the background and then DoFinalWork with the same DTO, so
            ' publishing happens only after the pages are added.
            aSyncTask.Run(AddressOf PrintMassiveData, obj, AddressOf DoFinalWork, obj)
        End If
    End Sub


    Private Sub PrintMassiveData(param As Object)
        Dim obj As DTOReport = DirectCast(param, DTOReport)
        If obj.PrePrintConfis.TodosAlunos Then
            ' Holds a class id. It starts as the session class, and when any enrolment is selected
            ' it is replaced by the class of the first selected enrolment.
            Dim firstMatriculaId As Integer = obj.MySession.Report.FK_Turma
            If obj.MySession.Report.Matriculas.Count > 0 Then
                firstMatriculaId = (New DALENSINOBASICO.Matricula(obj.MySession.Report.Matriculas.Keys.First)).Fk_Turma
            End If
            ' Students are filtered by the status codes 2, 3 and 5 and sorted by name, so the
            ' pages come out in alphabetical order.
            For Each item In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaListaAlunosTurma(firstMatriculaId, {2, 3, 5}).OrderBy(Function(x) x.NomeAluno)
                ImprimeMapa(obj, item.FK_Matricula)
            Next
        ElseIf obj.MySession.Report.Matriculas.Count > 0 Then
            ' Without the all-students option, prints one page for each selected enrolment key.
            For Each k In obj.MySession.Report.Matriculas
                ImprimeMapa(obj, k.Key)
            Next
        End If
    End Sub

    Private Sub DoFinalWork(ByVal obj As Object)
        Dim dto As DTOReport = obj
        ' On the communications path warnings are suppressed, so existing warning messages are
        ' hidden before publishing.
        If Not _showWarning Then
            Me.HideWarningMessage()
        End If
        ' Publishes every page added so far, and the bytes it returns back the PDF property.
        _pdf = PublishWithFileName(_send, dto.PrePrintConfis, NomeReduzidoRelatorio)
        ' Guardian addresses are logged only when the address option was chosen, which is the same
        ' flag that sets MostraMorada on each page.
        If dto.PrePrintConfis.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub

    Private Sub ImprimeMapa(ByVal obj As DTOReport, ByVal matriculaId As Integer)
        Dim matricula As New DALENSINOBASICO.Matricula(matriculaId)
        Dim aluno As New DALIDENT.IdentAluno(matricula.Fk_Aluno)
        Dim turmaServicenovoLayout As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim dicionarioNiveis As Dictionary(Of InovarServices.EnsinoBasico.NivelEnsino, Boolean)
        dicionarioNiveis = turmaServicenovoLayout.VerificaAnoTurmaPelaTurma(matricula.Fk_Turma)
        Dim cliloEnsino As String = turmaServicenovoLayout.DaNivelEnsinoTurma(matricula.Fk_Turma)
        ' Marks a secondary class. It selects the listing parameter and skips the transition
        ' mention further down.
        Dim isNivelEE = dicionarioNiveis.Item(NivelEnsino.Ensino_Secundario)
        ' These defaults assume period 3. They are replaced when the class has a last evaluation
        ' moment.
        Dim desigPeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(matricula.Fk_Turma, 3)
        Dim periodo = 3
        Dim lastmomento = Semestres.MomentosAvaliacaoHelper.GetLastMomento(matricula.Fk_Turma)
        Dim inicio As DateTime
        Dim termo As DateTime
        Dim dtAvaliacoes As DataTable = New DataTable()
        ' With no moment, the dates come from period 3 through BuildDatasPeriodos and the EB056
        ' listing is used. With a moment, the semester listing is used, along with the moment's
        ' Id, name, start date and end date.
        If lastmomento Is Nothing Then
            Dim dadosPeriodos = InovarServices.EnsinoBasico.Impressao.Helper.BuildDatasPeriodos(3, obj.DaListaDatasPeriodos)
            inicio = dadosPeriodos.DataInicio
            termo = dadosPeriodos.DataTermo
            dtAvaliacoes = (New InovarServices.EnsinoBasico.Impressao.EB056).ListarEX(isNivelEE, matricula.Fk_Turma, matriculaId, obj.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(matricula.Fk_Turma), obj.MyApp.Escola.Acores, True, obj.PrePrintConfis.ComParametros)
        Else
            dtAvaliacoes = (New Semestres.Relatorios.EB056ex).ListarEX(isNivelEE, matricula.Fk_Turma, matriculaId, obj.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(matricula.Fk_Turma), obj.MyApp.Escola.Acores, True, obj.PrePrintConfis.ComParametros)
            periodo = lastmomento.Id
            desigPeriodo = SemestresReportsHelper.GetNomeMomento(lastmomento.Id)
            inicio = lastmomento.Inicio
            termo = lastmomento.Fim
        End If
        ' Adds the student's extra-activity assessments for the chosen period and date range into
        ' dtAvaliacoes, using the column names given here.
        i9.Services.AtividadesExtra.Services.ConsultaService.GetAvaliacaoParaReports(dtAvaliacoes, matricula.Fk_Aluno, obj.MySession.AnoLectivo.Inteiro, periodo, inicio, termo, True, "Disciplina", "SinteseDescritiva",
                                                                                "Avaliacao_Qualitativa", "F_Justificadas", "F_InJustificadas", "F_Total")
        Dim ts As New InovarServices.EnsinoBasico.TurmaService
        Dim us As New GLOBAL_.UtilService
        Dim Transita As String = ""
        ' Transita is filled only for non-secondary classes and stays empty otherwise.
        If Not isNivelEE Then
            Transita = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().ListarMencaoByIdMatricula(matricula.Pk_Matricula, matricula.Fk_Turma)
        End If

        Dim turmaTurma As New DALENSINOBASICO.Turma(matricula.Fk_Turma)
        Dim anoTurma As New DALIDENT.NomeAnoEscolar(matricula.Fk_AnoNaTurma)
        Dim nivelNome As New DALIDENT.NomeAnoEscolar(matricula.Fk_Nivel)
        Dim anoDaTurma As New DALIDENT.NomeAnoEscolar(matricula.Fk_AnoNaTurma)
        Dim anoNome = anoTurma.Designacao
        Dim turnoNome = turmaTurma.Designacao
        Dim encedu As String = ""
        Dim moradaEE As String = ""
        Dim localidadeEE As String = ""
        Dim codigopostalEE As String = ""

        Dim dto = New InovarServices.EnsinoBasico.MatriculaService().DaDadosEncarregadoEducacao(matricula.Fk_EncarregadoEducacao)

        encedu = dto.Nome
        moradaEE = dto.Residencia
        ' Produces CP4, a hyphen, CP3, a space and then the locality, all in one string.
        codigopostalEE = dto.CP4 + "-" + dto.CP3 + " " + dto.Localidade
        ' Every guardian that was read is recorded, even when addresses are not shown. DoFinalWork
        ' decides whether the list is logged.
        _encEdus.Add(dto)

        Dim alinea As String = ""
        ' The paragraph text comes from the first row only, and it stays empty when the listing
        ' has no rows.
        If dtAvaliacoes.Rows.Count > 0 Then
            alinea = InovarMais.Core.Extensions.Data.DataRows.[Try](dtAvaliacoes.Rows(0), "Alinea")
        End If

        Dim dataSinteseEquipaPe As DALENSINOBASICO.EquipaPedagogicaSintese = (New InovarServices.EnsinoBasico.ProfessorService).DaEquipaPedagogicaSinteses(matricula.Pk_Matricula, periodo)

        ' Shows "--" for 1st cycle or pre-school classes and the level name otherwise. When
        ' ImprimirNivelAno is set, the form becomes level name, a slash and the year name.
        Dim nivel As String = If(dicionarioNiveis.Item(NivelEnsino.Ensino_Basico_1_Ciclo) OrElse
                                       dicionarioNiveis.Item(NivelEnsino.Pre_Escolar), "--", nivelNome.Designacao)
        If obj.PrePrintConfis.ImprimirNivelAno Then
            nivel = If(dicionarioNiveis.Item(NivelEnsino.Ensino_Basico_1_Ciclo) OrElse
                                       dicionarioNiveis.Item(NivelEnsino.Pre_Escolar), "--", nivelNome.Designacao + "/" + anoDaTurma.Designacao)
        End If
        ' Transition and the global assessment are always shown. Continuous printing maps to
        ' DisciplinaNaMesmaPagina, and the student number option chooses between the class number
        ' and the process number.
        Dim cfg As New EB056_EX.Configuracao() With {
            .MostraTransita = True, .MostraDominio = obj.PrePrintConfis.MostraDominio, .MostraAvaliacaoGlobal = True, .DisciplinaNaMesmaPagina = obj.PrePrintConfis.ImpressaoContinua, .NumeroAluno = If(obj.PrePrintConfis.NumeroAluno, Enums.NumeroAluno.NumeroTurma, Enums.NumeroAluno.PRocessoIndividual), .MostraMorada = obj.PrePrintConfis.ComMorada}
        ' CInt of NumeroAluno is 0 only for Processo, so NProcesso takes the process number
        ' for Processo and the class order number otherwise.
        Dim EB056Ex As New EB056_EX(New EB056_EX.Construtor() With {
            .IDRelatorio = NomeReduzidoRelatorio, .EncEducacao = encedu, .MoradaEE = moradaEE, .LocalidadeEE = localidadeEE, .CodigoPostalEE = codigopostalEE, .CicloEnsino = cliloEnsino,
            .AnoLetivo = obj.MySession.AnoLectivo.Texto, .Periodo = desigPeriodo, .Ano = ts.DaNomeAnoTurmaFormatado(matricula.Fk_Turma), .Turma = ts.DaDesignacaoTurma(matricula.Fk_Turma),
            .NomeAluno = aluno.Nome, .NProcesso = If(CInt(obj.PrePrintConfis.NumeroAluno) = 0, aluno.NumeroProcesso, matricula.NumeroOrdemTurma), .Nivel = nivel,
            .MedidasApoio = dataSinteseEquipaPe.MedidasApoio, .ApreciacaoGlobal = dataSinteseEquipaPe.ApreciacaoGlobal, .Alineas = alinea, .Transita = Transita,
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(matricula.Fk_Nivel)}, cfg)

        EB056Ex.AddSource(dtAvaliacoes)
        ' Takes the global assessment for the same enrolment and period used above.
        EB056Ex.AddSourceToAvaliacaoGlobal(obj.GetAvaliacaoGlobal(matricula.Pk_Matricula, periodo, False))
        MyBase.AddPage(EB056Ex, obj.PrePrintConfis.Formato)
        dtAvaliacoes.Dispose()
    End Sub

    ''' <summary>
    ''' Registers the view name for the RGPD log and starts an empty guardian list, which
    ''' ImprimeMapa depends on.
    ''' </summary>
    Private Sub SetDadosRGPD(ByVal entidadeUser As RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, String.Concat(NomeReduzidoRelatorio, " ", NomeExtensoRelatorio))
        _encEdus = New List(Of DALDTOs.DTOEncEducacao)()
    End Sub

    Private Sub SaveRGPDLog(ByVal encEdus As IEnumerable(Of DALDTOs.DTOEncEducacao))
        ' Logs the guardians read during printing as entities, with "Morada" as the field.
        RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.MoradaEncEdu), {"Morada"}.ToList())
    End Sub


    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clears earlier pages and the PDF so that each call yields a single student's document. A
        ' zero idMatricula does nothing and leaves PDF as Nothing.
        Me.ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        If (idMatricula <> 0) Then
            SetDadosRGPD(dtoR.GetEntidadeUtilizador)
            _showWarning = False
            ' Overwrites the caller's DTO with a fixed set of options: single student, domains,
            ' parameters and separate pages.
            dtoR.PrePrintConfis.TodosAlunos = False
            dtoR.PrePrintConfis.MostraDominio = True
            dtoR.PrePrintConfis.ComParametros = True
            dtoR.PrePrintConfis.ImpressaoContinua = False
            If options Is Nothing Then
                SetPreConfigs(dtoR.PrePrintConfis)
            End If
            ' Calls ImprimeMapa directly and synchronously, so the missing-student check in
            ' Imprime does not apply.
            ImprimeMapa(dtoR, idMatricula)
            DoFinalWork(dtoR)
        End If
    End Sub
End Class
