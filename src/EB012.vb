' Prints the student biographical record, either interactively from a button or synchronously for
' communications. The button path reads the session and opens the pre-print dialog. From
' enrolments, a class must be selected and several students can be chosen; otherwise the session's
' current student is used. The callback validates the students and runs StartPrintTask on an
' ASyncTask, with DoFinalWork as the completion step. PrintComunicacoes instead takes its session
' and school from a DTOReport and calls both steps directly in order. StartPrintTask and
' DoFinalWork share state through _semRegistos and _pdf.
Imports InovarServices.EnsinoBasico
Public Class EB012
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis, IAmReportComunicacoes

    ''' <summary>
    ''' Assigned in Btn_Click or PrintComunicacoes; ImprimeOtherMenu, PrintAll and PrintOne read it,
    ''' so one of those two must run first.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' Stores the constructor's allowTurma flag; True selects the path that requires a class and
    ''' allows choosing several students.
    ''' </summary>
    Private _fromMatriculas As Boolean
    Private _send As Boolean = True
    Private _pdf As Byte()
    Public Property Landscape As Boolean = False
    Public Property ImprimePriCicloSeparado As Boolean = False
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Filled before any printing and used in StartPrintTask to choose the signature label.
    ''' </summary>
    Private _NifEscola As String = ""
    Private _legenda As List(Of String)
    Public Sub New(allowTurma As Boolean)
        _fromMatriculas = allowTurma
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB012")
        ButtonToolTip = "Registo Biográfico do Aluno"

        SetActionToPrintClick(AddressOf Btn_Click)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Btn_Click()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}

        End Get
    End Property
    ''' <summary>
    ''' Starts every enum value at False and sets only Turma to True; the Aluno line keeps its
    ''' default of False.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(item) = False
            Next
            toReturn(ReportDataNeeded.Turma) = True
            toReturn(ReportDataNeeded.Aluno) = False

            Return toReturn
        End Get
    End Property

    Private Sub Btn_Click()
        _mysession = SessionHelper.GetFromSession

        ' Sets the levels offered by the dialog; StartPrintTask clears them again when printing
        ' starts.
        PreImpressao_NivelEnsinoEB012.SetAvailableLevels(AddLevels())
        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador())

        _NifEscola = ApplicationHelper.GetFromApplication.Escola.NIF
        If _fromMatriculas Then
            If _mysession.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Else
                PrePrint.Open(AddressOf ImprimeFromMatriculas, PrePrint.Opcao.AlunosEscolhaMultipla,
                                                        PrePrint.Opcao.PDF_DOC,
                                                        PrePrint.Opcao.NivelEnsinoEB012,
                              PrePrint.Opcao.TodasDisciplinasDoAluno, PrePrint.Opcao.EsconderDadosVazios, PrePrint.Opcao.ComAcoesDisciplinares)

            End If
        Else
            PrePrint.Open(AddressOf ImprimeOtherMenu, PrePrint.Opcao.PDF_DOC,
                                                        PrePrint.Opcao.NivelEnsinoEB012,
                          PrePrint.Opcao.TodasDisciplinasDoAluno, PrePrint.Opcao.EsconderDadosVazios, PrePrint.Opcao.ComAcoesDisciplinares)
        End If
    End Sub

    Private Sub ImprimeFromMatriculas(data As PrePrintDTO)
        If ValidStudent(data.Alunos) Then
            PrintAll(data)
        End If
    End Sub

    Private Sub ImprimeOtherMenu(data As PrePrintDTO)
        ' In this path the dialog has no student choice, so the session's current student is added
        ' as the only entry.
        data.Alunos.Add(_mysession.Report.FK_Aluno, _mysession.Report.NomeAluno)
        If ValidStudent(data.Alunos) Then
            PrintOne(data)
        End If
    End Sub

    ''' <summary>
    ''' Valid only when at least one student is present and none has id 0. For example, a session
    ''' with no student gives {0: name}, which fails. The warning is suppressed when the print comes
    ''' from e-mail communications.
    ''' </summary>
    Private Function ValidStudent(alunos As Dictionary(Of Int32, String)) As Boolean
        If alunos.Any AndAlso Not alunos.Any(Function(x) x.Key = 0) Then
            Return True
        Else
            If Not ReportingHelper.From_Comunicacoes_Email Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return False
        End If
    End Function

    Private Sub PrintAll(data As PrePrintDTO)
        Dim PDR As New MyData(0, _mysession.Report.FK_Turma, data, True)
        Dim Async As New ASyncTask(300, "", Nothing)
        Async.Run(AddressOf StartPrintTask, PDR, AddressOf DoFinalWork, data)
    End Sub


    Private Sub PrintOne(data As PrePrintDTO)
        Dim PDR As New MyData(0, _mysession.Report.FK_Turma, data, False)
        Dim Async As New ASyncTask(300, "", Nothing)
        Async.Run(AddressOf StartPrintTask, PDR, AddressOf DoFinalWork, data)
    End Sub

    ''' <summary>
    ''' Runs after StartPrintTask. A run without records leaves PDF as Nothing and shows a warning
    ''' instead of publishing.
    ''' </summary>
    Private Sub DoFinalWork(data As PrePrintDTO)
        HideWarningMessage()
        If _semRegistos Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
        Else
            _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)
        End If
    End Sub

    ''' <summary>
    ''' Reset to False at the start of each StartPrintTask, set True when the service returns no
    ''' document, and read by DoFinalWork.
    ''' </summary>
    Dim _semRegistos As Boolean

    Private Sub StartPrintTask(param As MyData)
        PreImpressao_NivelEnsinoEB012.CleanAvailableLevels()
        _semRegistos = False

        ' The ids to print are the keys of the chosen students; the names are not used.
        Dim printedIDs As New List(Of Integer)
        For Each toP As KeyValuePair(Of Integer, String) In param.Conf.Alunos
            printedIDs.Add(toP.Key)
        Next
        ' In the button path this DTOReport is a freshly constructed one from the four-argument
        ' MyData constructor; PrintComunicacoes passes its own.
        Dim MySession = param.dtoReport.MySession

        Dim periodo As Integer = MySession.AnoLectivo.Periodo
        Dim anoLectivo = MySession.AnoLectivo.Inteiro

        ' The session period is replaced only for a positive class id whose school uses semesters
        ' and has a configuration. For example, session period 2 with an active moment of classic
        ' period 1 prints period 1. A moment with PeriodoClassico 0 keeps 2.
        If param.PK_Turma > 0 AndAlso
           InovarServices.Semestres.MomentosAvaliacaoHelper.VerificaConfiguracaoUsaSemestresByTurmaId(param.PK_Turma, InovarMais.Core.Shared.AppItem.IdentificacaoService_EscolaService) Then

            Dim organizacao As New InovarServices.Semestres.MomentosDeAvaliacaoHelper(param.PK_Turma)
            If organizacao.HasConfig Then
                Dim momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo = organizacao.GetMomentoAtivo
                If momento IsNot Nothing AndAlso momento.PeriodoClassico > 0 Then
                    periodo = momento.PeriodoClassico
                End If
            End If
        End If

        Dim EB012_Impressao As New Impressao.EB012()
        Dim input As New InovarServices.EnsinoBasico.Impressao.EB012.Input With {
            .AnoLetivo = anoLectivo,
            .ComAcoesDisciplinares = param.Conf.ComAcoesDisciplinares,
            .ContentType = param.Conf.Formato,
            .EsconderRegistosVazios = param.Conf.EsconderRegistosVazios,
            .IdRelatorio = NomeReduzidoRelatorio,
            .IsAzores = param.dtoReport.MyApp.Escola.Acores,
            .NiveisEnsino = param.Conf.NiveisEnsino.ToList(),
            .Periodo = periodo,
            .PriCicloPDAsPorDisciplina = param.dtoReport.MyApp.Config.PDAPorDisciplinaPriCiclo,
            .PriCicloSeparado = param.Conf.EB012_1CicloSeparado,
            .TipoChefeServicosAdministrativos = param.dtoReport.MyApp.Escola.TipoChefeServicosAdministrativos,
            .TodasDisciplinasDoAluno = param.Conf.TodasDisciplinasDoAluno,
            .NiveisEnsinoPossiveis = AddLevels().ToList(),
            .Landscape = Landscape
        }

        ' Chooses the signature title from the school NIF held in _NifEscola.
        Dim printName As String = If(EnsinoBasico.Vars.SingularCases.GetManager(_NifEscola).WelnoLin(),
                                     "O(A) DIRETOR(A) PEDAGÓGICO(A)",
                                     "COORDENADOR DA ESCOLA")
        ' A Nothing result means none of the students had records, so no page is added and
        ' DoFinalWork warns.
        Dim EB012_1 = EB012_Impressao.PrintSeTemRegistos(printedIDs, input, printName)
        If EB012_1 Is Nothing Then
            _semRegistos = True
        Else
            AddPage(EB012_1)
        End If
        ' Logs RGPD access for every requested id, even when nothing was printed.
        SaveRGPDLog(printedIDs)
    End Sub


    ''' <summary>
    ''' Overridable list of levels, used for the dialog, for Input.NiveisEnsinoPossiveis and for the
    ''' communications DTO.
    ''' </summary>
    Public Overridable Function AddLevels() As NivelEnsino()
        Return {NivelEnsino._1CICLO, NivelEnsino._2CICLO, NivelEnsino._3CICLO, NivelEnsino.PRIMEIRO_CICLO_AUTONOMO, NivelEnsino._3CICLOCET, NivelEnsino._3CICLOPROF, NivelEnsino._3CICLO_DUAL, NivelEnsino._3CICLO_ARTISTICO, NivelEnsino.Extra}
    End Function
    ''' <summary>
    ''' Stores the user entity and the view name, short name plus long name, through RGPD_SetDados,
    ''' for RGPD_SaveLog to use later.
    ''' </summary>
    Private Sub SetDadosRGPD(entidadeUser As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, NomeReduzidoRelatorio & " " & NomeExtensoRelatorio)
    End Sub
    ''' <summary>
    ''' Unlike the class-list report, this logs unconditionally and records three accessed fields.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Int32))
        Dim camposAcedidos As New List(Of String)() From {
            "Data de nascimento",
            "Doc. Ident",
            "Foto do aluno"
            }

        RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.ToList()), camposAcedidos)

    End Sub

    ''' <summary>
    ''' Clears pages and PDF first, so nothing from an earlier print is carried over. It then prints
    ''' one student synchronously, with empty records shown, using the caller's session, school and
    ''' user entity.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _pdf = Nothing
        _send = send
        _mysession = dtoR.MySession
        _NifEscola = dtoR.MyApp.Escola.NIF
        PreImpressao_NivelEnsinoEB012.SetAvailableLevels(AddLevels())
        SetDadosRGPD(dtoR.GetEntidadeUtilizador())

        Dim data As New PrePrintDTO() With {.NiveisEnsino = AddLevels(), .EsconderRegistosVazios = False}
        ' Only the key matters here; StartPrintTask reads just the ids.
        data.Alunos(idAluno) = ""

        Dim printData As New MyData(idAluno, idTurma, data, False, dtoR)
        StartPrintTask(printData)
        DoFinalWork(data)
    End Sub

    ''' <summary>
    ''' Carries one print request into StartPrintTask: the dialog choices, the class id and the
    ''' DTOReport that supplies the session and the application.
    ''' </summary>
    Public Class MyData
        Public Property Conf As PrePrintDTO
        Public Property TodosOsAlunos As Boolean
        Public Property PK_Aluno As Int32

        Public ReadOnly Property PK_Turma As Integer

        Public Property dtoReport As DTOReport

        ''' <summary>
        ''' Supplies a new DTOReport, which is the overload used by the button path.
        ''' </summary>
        Public Sub New(pkAluno As Integer, pkTurma As Integer, conf As PrePrintDTO, todosAlunos As Boolean)
            Me.New(pkAluno, pkTurma, conf, todosAlunos, New DTOReport)
        End Sub

        Public Sub New(pkAluno As Integer, pkTurma As Integer, conf As PrePrintDTO, todosAlunos As Boolean, dto As DTOReport)
            dtoReport = dto
            _PK_Aluno = pkAluno
            _PK_Turma = pkTurma
            Me.Conf = conf
            TodosOsAlunos = todosAlunos
        End Sub

    End Class
End Class
