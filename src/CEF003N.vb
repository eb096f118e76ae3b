' Builds the certificate of qualifications (with grades) for the student currently selected in the
' session, starting from a toolbar button. A click or the `Print(send)` entry point checks the
' selection and captures who is viewing and from where. It then opens a pre-print options dialog
' whose callback runs `Imprime(data)`, which goes on to `GeraFicheiro`. `GeraFicheiro` renders one
' section per completed enrolment, publishes the result into `_pdf` and writes a data-protection
' access log from the captured fields.
Imports ComunsWeb
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web.Extensions.UI
Imports Relatorios
Imports Relatorios.Aluno
Imports InovarDestaques
Imports InovarDestaques.PanelSearchOptions
Imports InovarDestaques.PanelSearch
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD

Partial Public Class CEF003N
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis
    ''' <summary>
    ''' Passed to `PublishWithFileName` in `GeraFicheiro`; `Print(send)` overwrites it, while a
    ''' plain button click keeps whatever value was last stored.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until a run reaches the publish step, so any early warning exit leaves `PDF`
    ''' without a document.
    ''' </summary>
    Private _pdf As Byte()
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "CEF003N")
        ButtonToolTip = "Certificado de Qualificações (Com Notas)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "IAmReport"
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
        Print()
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every `ReportDataNeeded` value starts as False so the dictionary has a key for each
            ' one, and then only `Aluno` is switched on.
            Dim ht As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                ht(value) = False
            Next
            ht(ReportDataNeeded.Aluno) = True
            Return ht
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Identity, IP and view name are captured here, before the dialog opens, because `SaveRGPDLog`
    ''' reads these fields after the dialog callback has run.
    ''' </summary>
    Private Sub Print()
        Dim infoSession = SessionHelper.GetFromSession
        If infoSession.Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        PrePrint.Open(AddressOf Imprime, {PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.ComCabecalho, PrePrint.Opcao.ComUFCD, PrePrint.Opcao.IncluirRegistoParticipacao})
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        ' The session is read again at callback time, so the student, school year and level are
        ' those current when the dialog is confirmed.
        GeraFicheiro(SessionHelper.GetFromSession.Report.FK_Aluno, data.Formato, data.Extensao, data.ComCabecalho, data.ComUFCD, data.IncluirRegistoParticipacao, SessionHelper.GetFromSession.AnoLectivo.Inteiro, SessionHelper.GetFromSession.Report.FK_NivelEnsino)
    End Sub

    Private Sub GeraFicheiro(pkAluno As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, extensao As String, comCabecalho As Boolean, comUFCD As Boolean, incluirRegistoParticipacao As Boolean, anoLetivo As Integer, fk_nivelEnsino As Integer)
        Dim matriculas = New MatriculasNovoLayoutService().DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)
        If (matriculas.Count = 0) Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não teve CEF.")
            Exit Sub
        End If

        ' Enrolments without a valid conclusion date are ignored here and in the loop below, so
        ' two dated enrolments out of three give two rendered sections.
        If matriculas.Where(Function(x) Utils.EData(x.DataConclusao)).Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não tem data(s) de conclusão preenchidas.")
            Exit Sub
        End If

        Dim utilService As New GLOBAL_.UtilService
        Dim ident As New InovarDal.DALIDENT.IdentAluno(pkAluno)
        Dim tipoDoc = utilService.DaTipoIdentificacao(ident.Id_TipoDocIdent, False)
        ' An empty or whitespace document-type description falls back to the generic label "Doc.".
        If String.IsNullOrWhiteSpace(tipoDoc) Then tipoDoc = "Doc."

        For Each mat In matriculas.Where(Function(x) Utils.EData(x.DataConclusao))
            ' Returning here skips both publishing and logging for the whole run, whatever
            ' enrolments were processed before this one.
            If mat.TransitaExtenso = "Certificado Escolar" Then
                MyMsg.W("Este certificado não pode ser impresso porque o aluno terminou com Certificado Escolar.")
                Exit Sub
            End If

            Imprime(mat.PK_Matricula, pkAluno, ident.Nome, ident.Nascimento, tipoDoc, ident.OutroDocIdent, mat.DataConclusao, tipo, comCabecalho, comUFCD, incluirRegistoParticipacao, anoLetivo)
        Next

        _pdf = PublishWithFileName(_send, tipo, extensao, NomeReduzidoRelatorio, False)
        SaveRGPDLog({pkAluno})
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' The log entry is written only when there are ids; duplicates are removed before the
        ' entities are looked up, and it records birth date and identity document as the sensitive
        ' data shown.
        If idsAlunos.HasItems Then
            Dim dadosSensiveis = New String() {"Data de nascimento", "Doc. Ident"}.ToList
            RGPD_Helper.SaveRGPDLog(
                    RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), dadosSensiveis, _entUtilizador)
            )
        End If
    End Sub

End Class
