' Provides report buttons for the biographical student record. A click or a Print call runs
' Btn_Click, which records the user, IP and view name for the data-protection log. From the email
' path it prints straight away for the session's student. Otherwise it opens a pre-print dialog
' whose callback validates the selection and runs StartPrintTask through an ASyncTask, with
' DoFinalWork publishing the result into PDF. StartPrintTask resolves the student ids, builds the
' EB012 input from session, school and dialog settings, adds the printed page and writes the log
' entry. Subclasses change only the button texts, the levels from AddLevels and the layout flags.
Imports MembershipRolesProfiles.RGPD
Imports EnsinoBasico.DAL
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico
Imports InovarDal
Imports InovarMais.Core.Web.Extensions.UI

Public Class EB012_Telerik
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Set from allowTurma; true selects the dialog that offers printing every student of the class
    ''' and requires a class to be chosen.
    ''' </summary>
    Private _fromMatriculas As Boolean
    ''' <summary>
    ''' True for ordinary button clicks; Print overwrites it, and DoFinalWork passes it to Publish.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled by DoFinalWork with what Publish returns; Nothing until a print has completed.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' These three are set in Btn_Click and read by SaveRGPDLog, so every print must start from
    ''' Btn_Click for the log to be complete.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Copied into the report input by StartPrintTask; subclasses set them in their constructors.
    ''' </summary>
    Public Property Landscape As Boolean = False
    Public Property ImprimePriCicloSeparado As Boolean = False

    Private _legenda As List(Of String)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Wires the click action to Btn_Click; subclasses call this first and then overwrite
    ''' ButtonText and ButtonToolTip.
    ''' </summary>
    Public Sub New(allowTurma As Boolean)
        _fromMatriculas = allowTurma
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB012_T")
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

    ''' <summary>
    ''' Stores the send flag before running the same path as a click, so later publishing uses the
    ''' caller's choice.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Btn_Click()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False, then marks only Turma and Aluno as
    ''' True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                result(CType(item, ReportDataNeeded)) = False
            Next
            result(ReportDataNeeded.Turma) = True
            result(ReportDataNeeded.Aluno) = True
            Return result
        End Get
    End Property

    Private Sub Btn_Click()

        Dim TelaPrincipal As SessionHelper = SessionHelper.GetFromSession
        ' AddLevels is overridable, so a subclass's list reaches the dialog here; StartPrintTask
        ' clears it again once printing starts.
        PreImpressao_NivelEnsino.SetAvailableLevels(AddLevels())
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' The email path skips the dialog: it prints all AddLevels levels without hiding empty
        ' records, for the session student, and runs synchronously rather than through ASyncTask.
        If (ReportingHelper.From_Comunicacoes_Email = True) Then
            Dim conf As New PrePrintDTO With {
                .NiveisEnsino = AddLevels(),
                .EsconderRegistosVazios = False
            }
            Dim data As New MyData(TelaPrincipal.Report.FK_Aluno, 0, conf)
            StartPrintTask(data)
            DoFinalWork(conf)
        Else
            If _fromMatriculas Then
                ' Printing from enrolments needs a class even for a single student, so a missing
                ' class stops here with a warning.
                If TelaPrincipal.Report.FK_Turma = 0 Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                    Return
                End If
                PrePrint.Open(AddressOf ImprimeFromMatriculas,
                      PrePrint.Opcao.TodosAlunos,
                      PrePrint.Opcao.PDF_DOC,
                      PrePrint.Opcao.NivelEnsino,
                      PrePrint.Opcao.TodasDisciplinasDoAluno,
                      PrePrint.Opcao.EsconderDadosVazios,
                      PrePrint.Opcao.ComAcoesDisciplinares)
            Else
                PrePrint.Open(AddressOf ImprimeOtherMenu,
                      PrePrint.Opcao.PDF_DOC,
                      PrePrint.Opcao.NivelEnsino,
                      PrePrint.Opcao.TodasDisciplinasDoAluno,
                      PrePrint.Opcao.EsconderDadosVazios,
                      PrePrint.Opcao.ComAcoesDisciplinares)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks for a selected student only when not printing the whole class.
    ''' </summary>
    Private Sub ImprimeFromMatriculas(data As PrePrintDTO)
        If Not data.TodosAlunos AndAlso Not ValidStudent() Then
            Return
        End If
        If data.TodosAlunos Then
            PrintAll(data)
        Else
            PrintOne(data)
        End If
    End Sub

    Private Sub ImprimeOtherMenu(data As PrePrintDTO)
        If Not ValidStudent() Then
            Return
        End If
        PrintOne(data)
    End Sub

    ''' <summary>
    ''' The warning is suppressed on the email path, where there is no user to see it, but the
    ''' result is still False.
    ''' </summary>
    Private Function ValidStudent() As Boolean
        Dim TelaPrincipal As SessionHelper = SessionHelper.GetFromSession
        If TelaPrincipal.Report.FK_Aluno = 0 Then
            If Not ReportingHelper.From_Comunicacoes_Email Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' A student id of 0 and the session's class id make StartPrintTask load every enrolment of
    ''' that class.
    ''' </summary>
    Private Sub PrintAll(data As PrePrintDTO)
        Dim param As New MyData(0, SessionHelper.GetFromSession.Report.FK_Turma, data)
        Dim task As New ASyncTask(300, "", Nothing)
        task.Run(AddressOf StartPrintTask, param, AddressOf DoFinalWork, data)
    End Sub

    ''' <summary>
    ''' A class id of 0 makes StartPrintTask print only this student.
    ''' </summary>
    Private Sub PrintOne(data As PrePrintDTO)
        Dim param As New MyData(SessionHelper.GetFromSession.Report.FK_Aluno, 0, data)
        Dim task As New ASyncTask(300, "", Nothing)
        task.Run(AddressOf StartPrintTask, param, AddressOf DoFinalWork, data)
    End Sub

    ''' <summary>
    ''' Runs after StartPrintTask finishes; it hides the progress warning and then publishes,
    ''' storing the bytes in PDF.
    ''' </summary>
    Private Sub DoFinalWork(data As PrePrintDTO)
        HideWarningMessage()
        _pdf = Publish(_send, data)
    End Sub

    ''' <summary>
    ''' Runs as the ASyncTask body, or directly on the email path, and reads session and school data
    ''' through param rather than directly.
    ''' </summary>
    Private Sub StartPrintTask(param As MyData)
        PreImpressao_NivelEnsino.CleanAvailableLevels()
        Dim idsAlunos As New List(Of Integer)
        Dim input As Global.InovarServices.EnsinoBasico.Impressao.EB012.Input
        Dim relatorio As Global.InovarServices.EnsinoBasico.Impressao.EB012

        ' A positive class id takes precedence; each enrolment in the class adds its student id,
        ' so a class of 25 enrolments yields 25 ids.
        If param.PK_Turma > 0 Then
            For Each matricula As DALENSINOBASICO.Matricula In New DALENSINOBASICO.MatriculaCollection().Where(DALENSINOBASICO.Matricula.Columns.Fk_Turma, param.PK_Turma).Load()
                idsAlunos.Add(matricula.Fk_Aluno)
            Next
        Else
            idsAlunos.Add(param.PK_Aluno)
        End If

        relatorio = New Global.InovarServices.EnsinoBasico.Impressao.EB012
        ' Combines the dialog choices in param.Conf, school year and period, school settings and
        ' this button's layout flags; the possible levels come from AddLevels, so overrides apply
        ' here too.
        input = New Global.InovarServices.EnsinoBasico.Impressao.EB012.Input With {
            .AnoLetivo = param.MySession.AnoLectivo.Inteiro,
            .ComAcoesDisciplinares = param.Conf.ComAcoesDisciplinares,
            .ContentType = param.Conf.Formato,
            .EsconderRegistosVazios = param.Conf.EsconderRegistosVazios,
            .IdRelatorio = NomeReduzidoRelatorio,
            .IsAzores = param.MyApp.Escola.Acores,
            .NiveisEnsino = param.Conf.NiveisEnsino.ToList(),
            .Periodo = param.MySession.AnoLectivo.Periodo,
            .PriCicloPDAsPorDisciplina = param.MyApp.Config.PDAPorDisciplinaPriCiclo,
            .PriCicloSeparado = ImprimePriCicloSeparado,
            .TipoChefeServicosAdministrativos = param.MyApp.Escola.TipoChefeServicosAdministrativos,
            .TodasDisciplinasDoAluno = param.Conf.TodasDisciplinasDoAluno,
            .NiveisEnsinoPossiveis = AddLevels().ToList(),
            .Landscape = Landscape
        }
        ' The log is saved only after the report has printed, so a failing print writes no entry.
        AddPage(relatorio.Print(idsAlunos, input))
        SaveRGPDLog(idsAlunos)
    End Sub

    ''' <summary>
    ''' Base level list; EB012a and EB012a_Telerik return the same values without the first one.
    ''' </summary>
    Public Overridable Function AddLevels() As NivelEnsino()
        Return New NivelEnsino() {
            CType(2, NivelEnsino),
            CType(3, NivelEnsino),
            CType(4, NivelEnsino),
            CType(61, NivelEnsino),
            CType(53, NivelEnsino),
            CType(52, NivelEnsino),
            CType(58, NivelEnsino),
            CType(59, NivelEnsino),
            CType(26, NivelEnsino)
        }
    End Function

    ''' <summary>
    ''' An empty id list writes nothing; otherwise a single entry links all the students to the
    ''' three listed data categories and the user captured in Btn_Click.
    ''' </summary>
    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        If Not Global.InovarServices.Extensions.HasItems(idsAlunos) Then
            Return
        End If
        Dim dados As List(Of String)
        Dim log As RGPD_Log
        dados = New String() {"Data de nascimento", "Doc. Ident", "Foto do aluno"}.ToList()
        log = RGPD_Helper.BuildLog(_ip, _vista, Global.InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.ToList()), dados, _entUtilizador)
        RGPD_Helper.SaveRGPDLog(log)
    End Sub

    ''' <summary>
    ''' Carries the print target and dialog settings into StartPrintTask; a non-zero PK_Turma means
    ''' the whole class, otherwise PK_Aluno alone.
    ''' </summary>
    Public Class MyData
        Inherits DTOReport

        Private _PK_Turma As Integer

        Public Property Conf As PrePrintDTO
        Public Property PK_Aluno As Integer

        Public ReadOnly Property PK_Turma As Integer
            Get
                Return _PK_Turma
            End Get
        End Property

        ''' <summary>
        ''' The class id is only settable here, while PK_Aluno and Conf stay writable through their
        ''' properties.
        ''' </summary>
        Public Sub New(pkAluno As Integer, pkTurma As Integer, conf As PrePrintDTO)
            _PK_Aluno = pkAluno
            _PK_Turma = pkTurma
            Me.Conf = conf
        End Sub
    End Class
End Class

''' <summary>
''' Sets its own button texts, turns on separate first-cycle printing and overrides AddLevels with
''' the shorter level list.
''' </summary>
Public Class EB012a
    Inherits EB012

    Public Sub New(allowTurma As Boolean)
        MyBase.New(allowTurma)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB012a")
        ButtonToolTip = "Registo Biográfico do Aluno (1º ciclo incluído)"
        ImprimePriCicloSeparado = True
    End Sub

    Public Overrides Function AddLevels() As NivelEnsino()
        Return New NivelEnsino() {
            CType(3, NivelEnsino),
            CType(4, NivelEnsino),
            CType(61, NivelEnsino),
            CType(53, NivelEnsino),
            CType(52, NivelEnsino),
            CType(58, NivelEnsino),
            CType(59, NivelEnsino),
            CType(26, NivelEnsino)
        }
    End Function
End Class

''' <summary>
''' Same as EB012_Telerik but prints the first cycle separately and offers the shorter level list
''' from its AddLevels.
''' </summary>
Public Class EB012a_Telerik
    Inherits EB012_Telerik

    Public Sub New(allowTurma As Boolean)
        MyBase.New(allowTurma)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB012a_T")
        ButtonToolTip = "Registo Biográfico do Aluno (1º ciclo incluído)"
        ImprimePriCicloSeparado = True
    End Sub

    Public Overrides Function AddLevels() As NivelEnsino()
        Return New NivelEnsino() {
            CType(3, NivelEnsino),
            CType(4, NivelEnsino),
            CType(61, NivelEnsino),
            CType(53, NivelEnsino),
            CType(52, NivelEnsino),
            CType(58, NivelEnsino),
            CType(59, NivelEnsino),
            CType(26, NivelEnsino)
        }
    End Function
End Class

''' <summary>
''' Same report with different button texts and Landscape set, which StartPrintTask passes into the
''' report input.
''' </summary>
Public Class EB015_Telerik
    Inherits EB012_Telerik

    Public Sub New(allowTurma As Boolean)
        MyBase.New(allowTurma)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB015_T")
        ButtonToolTip = "Registo biográfico (Básico)"
        Landscape = True
    End Sub
End Class
