' Prints a certificate-records report for each enrolment selected in the session, after a yes/no
' question about including records from earlier cycles. Imprime captures the caller IP, the view
' name and the user entity once per run. It then adds a page per enrolment through the service
' helper and writes a data-access log per student. Finally it publishes all pages as one PDF into
' _pdf.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarDal.DALIDENT
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao

Public Class EB230
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Vars"

    Private _send As Boolean = True
    Private _pdf As Byte()
    Private _app As InovarMais.Core.Shared.AppItem
    Private _eb230Helper As InovarServices.EnsinoBasico.Impressao.EB230

    ''' <summary>
    ''' Set at the start of each Imprime run and read by SaveRGPDLog for every student, so they must
    ''' be assigned before the loop.
    ''' </summary>
    Private _ip As String
    Private _vista As String
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade

#End Region

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Chains to New() for the button setup, then creates the helper that GeraReport uses.
    ''' </summary>
    Public Sub New(app As InovarMais.Core.Shared.AppItem)
        Me.New()
        _app = app
        _eb230Helper = New InovarServices.EnsinoBasico.Impressao.EB230(_app)
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB230")
        ButtonToolTip = "Registos para certificado"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    ''' <summary>
    ''' Only Aluno and Alunos are requested; every other ReportDataNeeded value stays False.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim tableTypes As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                tableTypes(value) = False
            Next

            tableTypes(ReportDataNeeded.Aluno) = True
            tableTypes(ReportDataNeeded.Alunos) = True
            Return tableTypes
        End Get
    End Property

#Region "Print"

    ''' <summary>
    ''' The answer to the yes/no question is written into IncluirRegistosCiclosAnteriores on the
    ''' PrePrintDTO before Imprime receives it.
    ''' </summary>
    Private Sub Print()
        PrePrint.Open(AddressOf Imprime,
                      Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Incluir registos de ciclos anteriores?", New Action(Of Boolean, PrePrintDTO)(Sub(x, opcoes) opcoes.IncluirRegistosCiclosAnteriores = x)}))
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        Dim sessHelper = SessionHelper.GetFromSession
        Dim appHelper = ApplicationHelper.GetFromApplication
        Dim anoLectivo As Integer

        If _app = 1 Then
            anoLectivo = sessHelper.AnoLectivoProfissional.AnoLectivoInteiro
        Else
            anoLectivo = sessHelper.AnoLectivo.Inteiro
        End If

        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()

        ' Each enrolment in the session selection produces a GeraReport call and a log entry; the
        ' log is saved whether or not a page was added.
        For Each kvp In sessHelper.Report.Matriculas
            Dim idMatricula As Integer = kvp.Value
            Dim aluno = New IdentAluno(idMatricula)

            GeraReport(idMatricula, anoLectivo, data.IncluirRegistosCiclosAnteriores, sessHelper.Report.FK_Turma, appHelper.Config.TemProfissional, appHelper.Escola_Profissional.Nome, appHelper.Config_profissional.AnoCurricular123)

            SaveRGPDLog(aluno)
        Next

        ' Published once after the loop, so every student's pages end up in a single PDF.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, "", NomeReduzidoRelatorio)

        Me.Cursor = Cursors.Default
    End Sub

    Private Sub GeraReport(idAluno As Integer, anoLetivoAtivo As Integer, incluirRegistosCiclosAnteriores As Boolean, idTurma As Integer, temProfissional As Boolean, nomeEscolaProfissional As String, anoCurricular123 As Boolean)

        Dim reportBook = _eb230Helper.GetReport(idAluno, anoLetivoAtivo, incluirRegistosCiclosAnteriores, idTurma, NomeReduzidoRelatorio, temProfissional, nomeEscolaProfissional, anoCurricular123)

        ' A Nothing result from the helper adds no page for that enrolment.
        If reportBook IsNot Nothing Then
            AddPage(reportBook, DownloadContentType.PDF)
        End If
    End Sub

#End Region

#Region "RGPD"

    Private Sub SaveRGPDLog(aluno As IdentAluno)

        ' No log is written for a record that was not found or is new.
        If aluno Is Nothing OrElse aluno.IsNew Then
            Exit Sub
        End If

        ' Records "Doc. Ident" as the category of personal data exposed by this view.
        Dim list As List(Of String) = {"Doc. Ident"}.ToList()
        Dim entAluno = InovarServices.RGPD_Helper.BuildEntidadeFromAluno(aluno)
        Dim log = RGPD_Helper.BuildLog(_ip, _vista, entAluno, list, _entUtilizador)

        RGPD_Helper.SaveRGPDLog(log)
    End Sub

#End Region

End Class
