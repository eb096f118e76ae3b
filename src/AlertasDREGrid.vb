' Defines two report buttons that print student reports and then record whose personal data was
' accessed. EB019 checks that a class or class list is selected and captures the user, IP and view
' name. It then opens an options dialog whose callback builds one photo-list report per class,
' publishes them as one document and writes a single RGPD log entry. EB020 needs a selected
' student, enrollment and class, asks whether to include a reason field, and builds one
' cancellation-request page per enrollment in a background task before publishing and logging each
' student. Both keep per-run state in fields, so the capture steps must run before the logging
' that reads them.
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports System.Web
Imports InovarWebControls
Imports InovarServices
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions.Data

Public Class EB019
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Stays True unless Print(send) or PrintByGalmelioTest sets it; passed to
    ''' PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by PublishWithFileName in the last Imprime run; it stays Nothing
    ''' until a print completes and is exposed through PDF.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Set by Print before the options dialog opens and read by SaveRGPDLog after publishing, so
    ''' the log records who printed, from where and which view.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    ''' <summary>
    ''' Collects the student ids returned for every class printed in one run; it is recreated at the
    ''' start of each run so the log covers only that run, and duplicates are removed when logging.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

    ''' <summary>
    ''' When the button is not created from the report listing, the session report state fills its
    ''' class list automatically. ButtonText gets the certification-aware name derived from "EB019",
    ''' and a click runs the parameterless Print.
    ''' </summary>
    Public Sub New(Optional fromRelatorios As Boolean = False)

        Dim sess = SessionHelper.GetFromSession

        If fromRelatorios = False Then
            sess.Report.TurmasAutoFill()
        End If

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB019")
        ButtonToolTip = "Relação de Turma - Fotos"
        SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' The long name is the tooltip text, so changing ButtonToolTip also changes the view string
    ''' written to the RGPD log.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Rebuilt from ButtonText on every read; it serves as report identifier, file name and part of
    ''' the RGPD view.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Lets hosting code print without a click; the flag is stored before the shared flow so the
    ''' publish call in Imprime uses it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts at False and only Turma and Turmas are switched on, so
    ''' callers get a key for every enum member; with five members, five keys come back and two are
    ''' True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each o As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(o) = False
            Next
            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Turmas) = True
            Return r
        End Get
    End Property

    Private Sub Print()

        Dim mySession = SessionHelper.GetFromSession

        ' Stops only when neither a single class nor a class list is selected; either one is
        ' enough to continue.
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _idsAlunos = New List(Of Integer)

        ' The dialog calls Imprime through the Opcoes delegate with its pre-print settings and the
        ' photo-overlay choice; nothing prints unless the dialog invokes it.
        Using frm As New JOpcoesEB019
            frm.Opcoes = AddressOf Imprime
            frm.ShowDialog()
        End Using

    End Sub

    ''' <summary>
    ''' Never sends. The caller's DTO decides TestesGalmelio, which hides the warning message.
    ''' </summary>
    Public Sub PrintByGalmelioTest(data As DTOPrintEB019)
        ' The id list must be created here because this path skips Print, where it is otherwise
        ' created; without it AddRange in ImprimeMapa019 would work on Nothing.
        _send = False
        _idsAlunos = New List(Of Integer)
        Imprime(data, False)
    End Sub

    ''' <summary>
    ''' Adds the selected class to the session class list before building the DTO, so a single
    ''' selected class is printed even when the list was empty; FK_Turma 12 with an empty list
    ''' yields one report for class 12.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO, situacaoMatriculaSobreFotografia As Boolean)

        Dim mySession = SessionHelper.GetFromSession
        mySession.Report.TurmasAdd(mySession.Report.FK_Turma, "")

        Imprime(New DTOPrintEB019 With {.Data = data, .TestesGalmelio = False, .Turmas = mySession.Report.Turmas}, situacaoMatriculaSobreFotografia)
    End Sub

    Private Sub Imprime(data As DTOPrintEB019, situacaoMatriculaSobreFotografia As Boolean)

        ' One report per dictionary key, each added as pages to the same button output, so all
        ' classes end up in one published document; the dictionary values are not used here.
        For Each item In data.Turmas
            ImprimeMapa019(item.Key, data, situacaoMatriculaSobreFotografia)
        Next

        If (data.TestesGalmelio) Then
            HideWarningMessage()
        End If

        ' Publishing happens once after all classes, then the log is saved with the ids gathered
        ' across them.
        _pdf = PublishWithFileName(_send, data.Data, NomeReduzidoRelatorio)
        SaveRGPDLog(_idsAlunos)

    End Sub

    ''' <summary>
    ''' Fetches the class data using the school settings for numbering and alphabetical order. It
    ''' builds the report from the header constructor and the photo-overlay flag, appends it in the
    ''' chosen format, and keeps the student ids for the log.
    ''' </summary>
    Private Sub ImprimeMapa019(pkTurma As Integer, data As DTOPrintEB019, situacaoMatriculaSobreFotografia As Boolean)

        Dim dados = GetDados(pkTurma, NomeReduzidoRelatorio, data.MySession.AnoLectivo.Texto, data.MyApp.Config.NumPautaTurmaProcesso, data.MyApp.Config.OrdenarPautaAlfabeticamente)

        Dim Report As New Relatorios.Alunos.EB019(dados.Construtor, situacaoMatriculaSobreFotografia)
        Report.AddSource(dados.DadosReport)

        AddPage(Report, data.Data.Formato, False)

        _idsAlunos.AddRange(dados.IdsAlunosRGPD)

    End Sub

    ''' <summary>
    ''' Carries the class map (id to name) and the pre-print options; TestesGalmelio only decides
    ''' whether the warning message is hidden.
    ''' </summary>
    Public Class DTOPrintEB019
        Inherits DTOReport
        Property TestesGalmelio As Boolean
        Property Turmas As New Dictionary(Of Integer, String)
        Property Data As PrePrintDTO
    End Class

    ''' <summary>
    ''' Shared, so the same data can be obtained without a button instance. One lookup gives the
    ''' level flags: basic or pre-school classes get the signature title "O(A) Docente Titular",
    ''' others "O(A) Diretor de Turma". The professional flag only affects the student listing.
    ''' </summary>
    Public Shared Function GetDados(pkTurma As Integer, nomeReduzido As String, textoAnoLectivo As String, NumPautaTurmaProcesso As Boolean, OrdenarPautaAlfabeticamente As Boolean) As Dados

        Dim service As New InovarServices.EnsinoBasico.TurmaService
        Dim serviceGlobal As New InovarServices.GLOBAL_.EscolaService

        Dim dicionario = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)
        Dim isTurma1ano2ano = dicionario(InovarServices.EnsinoBasico.NivelEnsino.Basico)
        Dim isPreescola = dicionario(InovarServices.EnsinoBasico.NivelEnsino.Pre)
        Dim isprofissional = dicionario(InovarServices.EnsinoBasico.NivelEnsino.Profissional)

        Dim BO = New InovarServices.EnsinoBasico.Impressao.EB019

        Dim cargo = If(isTurma1ano2ano = True OrElse isPreescola = True, "O(A) Docente Titular", "O(A) Diretor de Turma")

        ' Cargo and DiretorTurma both receive the class director's name, fetched by two separate
        ' service calls.
        Dim construtor As New Relatorios.Alunos.EB019.Construtor With {
            .IDRelatorio = nomeReduzido,
            .Escola = serviceGlobal.DaNomeEscolaPelaTurma(pkTurma),
            .AnoLetivo = textoAnoLectivo,
            .Turma = service.DaDesignacaoTurma(pkTurma),
            .CargoAssinatura = cargo,
            .Cargo = service.DaDadosDirectorTurma(pkTurma).Nome,
            .Delegado = service.DaNomeDelegadoDeTurma(pkTurma),
            .DiretorTurma = service.DaDadosDirectorTurma(pkTurma).Nome,
            .SubDelegado = service.DaNomeSubDelegadoDeTurma(pkTurma),
            .Ano = service.DaNomeAnoTurma(pkTurma)
        }

        ' The ids read from BO.DaIdsAlunosConsultados are taken after Listar on the same object,
        ' so they belong to this listing.
        Dim detalheReport As List(Of Relatorios.Alunos.EB019.Formula) = BO.Listar(pkTurma, NumPautaTurmaProcesso, OrdenarPautaAlfabeticamente, isprofissional).ToTypedList(Of Relatorios.Alunos.EB019.Formula)()

        Return New Dados With {
                .Construtor = construtor,
                .DadosReport = detalheReport,
                .IdsAlunosRGPD = BO.DaIdsAlunosConsultados
                }

    End Function

    ''' <summary>
    ''' Writes one log entry for all distinct students, with the student photo as the sensitive
    ''' field; nothing is written when the list has no items.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))

        If idsAlunos.HasItems Then
            Dim camposSensiveis As List(Of String) = {"Foto do aluno"}.ToList
            RGPD_Helper.SaveRGPDLog(
            RGPD_Helper.BuildLog(_ip, _vista,
            InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), camposSensiveis, _entUtilizador))
        End If

    End Sub

    ''' <summary>
    ''' Groups the header, the rows and the consulted student ids returned by GetDados.
    ''' </summary>
    Public Class Dados

        Public Property Construtor As Relatorios.Alunos.EB019.Construtor

        Public Property DadosReport As List(Of Relatorios.Alunos.EB019.Formula)

        Public Property IdsAlunosRGPD As List(Of Integer)

    End Class

End Class

''' <summary>
''' Report button for an enrollment cancellation request; it logs access to date of birth and
''' identity document for each printed student.
''' </summary>
Public Class EB020
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Whether the published output is sent; it stays True unless Print(send) changes it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        btPrint_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Same pattern as EB019, but only Turma and Aluno are switched on.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each o In [Enum].GetValues(GetType(ReportDataNeeded))
                r(o) = False
            Next
            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Aluno) = True
            Return r
        End Get
    End Property

    ''' <summary>
    ''' Replaced by GeneratePrint with one identity object per printed student and read by Finish
    ''' for the RGPD log.
    ''' </summary>
    Private alunos = New List(Of InovarDal.DALIDENT.IdentAluno)

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB020")
        ButtonToolTip = "Pedido de Anulação de Matrícula"
        SetActionToPrintClick(AddressOf btPrint_Click)
    End Sub

    Private Sub btPrint_Click()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession

        ' All three keys must be non-zero; any zero shows the missing-student warning.
        If (mySession.Report.FK_Aluno = 0 OrElse mySession.Report.FK_Matricula = 0 OrElse mySession.Report.FK_Turma = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' The request text and the school locality are captured before the yes/no question, so
        ' both answers share the same DTO.
        Dim data = New MyDTO
        data.PrePrintConfis = New PrePrintDTO
        data.Requerimento = EB020Session.Requerimento
        data.Local = UtilsNewLayout.GetLocalidadeEscola

        ' Yes runs Generate with the reason field, No without it; either answer starts the same
        ' background generation.
        MyMsg.YN("Mostrar campo para indicar motivo do pedido?", "Imprimir", Sub() Generate(data, True), Sub() Generate(data, False))

    End Sub

    Private Sub Generate(data As MyDTO, incluirMotivo As Boolean)
        ' Run receives the page building and the publishing as separate delegates; Finish relies
        ' on the pages and the alunos list that GeneratePrint produces.
        Dim task As New ASyncTask(300, "", Nothing)
        task.Run(Sub() GeneratePrint(data, incluirMotivo), Sub() Finish(data))
    End Sub

    Private Sub GeneratePrint(data As MyDTO, incluirMotivo As Boolean)

        ' Maps enrollment id to student id; the selected enrollment is written in, adding or
        ' overwriting, so the selected student always prints. FK_Matricula 7 with FK_Aluno 40
        ' gives the entry 7→40.
        Dim myMatriculas As Dictionary(Of Integer, Integer) = data.MySession.Report.Matriculas
        myMatriculas(data.MySession.Report.FK_Matricula) = data.MySession.Report.FK_Aluno

        Me.Cursor = Cursors.WaitCursor

        ' Now is read once so the long date text and the date argument match on every page.
        Dim agora = Now

        alunos = New List(Of InovarDal.DALIDENT.IdentAluno)

        ' One page per entry, with the key as enrollment and the value as student; each student's
        ' identity is then loaded for the log.
        For Each aluno In myMatriculas
            AddPage(New InovarServices.EnsinoSecundario.Impressao.EB020().GetReportEnsinoRegular(aluno.Value, aluno.Key, InovarDal.Tipo.EnsinoRegular, data.MySession.Report.FK_Turma, incluirMotivo, data.MySession.AnoLectivo.Inteiro, data.MyApp.Escola.TipoOrgaoGestao, data.MyApp.Escola.NomeImpressao, NomeReduzidoRelatorio, data.Local, Utils.ConstroiDataExtenso(agora, False), data.MySession.User.Nome, agora, "", data.PrePrintConfis.Formato, False, False))
            Dim identAluno = New InovarDal.DALIDENT.IdentAluno(aluno.Value)
            alunos.Add(identAluno)
        Next

    End Sub

    ''' <summary>
    ''' Publishes with the format and extension from the pre-print options, restores the cursor,
    ''' then logs the printed students.
    ''' </summary>
    Private Sub Finish(data As DTOReport)
        _pdf = PublishWithFileName(_send, data.PrePrintConfis.Formato, data.PrePrintConfis.Extensao, NomeReduzidoRelatorio, False)
        Me.Cursor = Cursors.Default

        SaveRGPDLog(alunos)
    End Sub

    ''' <summary>
    ''' One log entry per student, skipping Nothing and unsaved identities, with date of birth and
    ''' identity document as the sensitive fields.
    ''' </summary>
    Private Sub SaveRGPDLog(alunos As List(Of InovarDal.DALIDENT.IdentAluno))

        Dim camposSensiveis As List(Of String) = {"Data de nascimento", "Doc. Ident"}.ToList
        For Each aluno In alunos
            If aluno IsNot Nothing AndAlso Not aluno.IsNew Then
                RGPD_Helper.SaveRGPDLog(
            RGPD_Helper.BuildLog(_ip, _vista,
            InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno), camposSensiveis, _entUtilizador))
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds the school locality and the request text to the common report options.
    ''' </summary>
    Public Class MyDTO
        Inherits DTOReport
        Property Local As String
        Property Requerimento As String
    End Class

End Class
