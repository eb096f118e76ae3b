' Builds a report button that prints a certificate of attendance for each completed CEF enrolment
' of the student selected in the session, plus a small final variant of another report button. A
' click or Print(send) first checks that a student is selected. It then records the user entity,
' caller IP and view name, and opens a pre-print dialog offering PDF or DOC. The dialog's callback
' runs GeraFicheiro, which adds one page per enrolment with a completion date, publishes the pages
' into PDF and writes a data-protection access log. The fields _entUtilizador, _ip and _vista are
' set in Print before the dialog opens and are read later by SaveRGPDLog, so the log depends on
' that order.
Imports System.Collections.Generic
Imports InovarMais.Reporting
Imports Relatorios.Alunos
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarDal
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI

Public Class CEF003F
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with send on; only Print(send) changes
    ''' it, and the new value stays for later prints by the same instance.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes from the last publish; it stays Nothing until GeraFicheiro has completed
    ''' one.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF003F")
        Me.ButtonToolTip = "Certificado de Frequência"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so the button declares no teaching levels.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts False and only Aluno is then switched on,
            ' telling the caller that the report needs just a selected student.
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(x) = False
            Next
            d(ReportDataNeeded.Aluno) = True
            Return d
        End Get
    End Property

    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private Sub Print()
        ' An FK_Aluno of 0 means no student is chosen; stopping here skips the dialog and leaves
        ' the log fields unset.
        If SessionHelper.GetFromSession().Report.FK_Aluno = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.UI.General.GetCallerIP(Me)
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"

        ' Imprime(data) runs as the dialog's callback and passes on the chosen format and
        ' extension.
        PrePrint.Open(AddressOf Imprime, New PrePrint.Opcao() {PrePrint.Opcao.PDF_DOC})
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        GeraFicheiro(SessionHelper.GetFromSession().Report.FK_Aluno, data.Formato, data.Extensao)
    End Sub


    Private Sub GeraFicheiro(pkAluno As Integer, tipo As DownloadContentType, extensao As String)

        Dim mep As List(Of DTODadosMatriculaAlunoCEFParaImpressao) = _
           New MatriculasNovoLayoutService().DaListaPKMatriculasCEFEDataConclusaoDoAluno(pkAluno)

        ' With no CEF enrolments, or none with a completion date, nothing is published and
        ' nothing is logged.
        If mep.Count = 0 Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não teve CEF.")
            Exit Sub
        End If

        ' mep is non-empty here but may hold only enrolments that Utils.EData rejects as
        ' completion dates; in that case nothing is printed.
        If Not mep.Any(Function(x) Utils.EData(x.DataConclusao)) Then
            MyMsg.W("O(A) aluno(a) selecionado(a) não tem data(s) de conclusão preenchidas.")
            Exit Sub
        End If

        Dim utilService As New GLOBAL_.UtilService
        Dim identAluno As New DALIDENT.IdentAluno(pkAluno)
        ' The document type is looked up once and reused on every page.
        Dim tipoDoc As String = utilService.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, False)

        ' Each enrolment with a completion date becomes one page, in list order; for example,
        ' three enrolments of which two have dates give a two-page document.
        For Each m As DTODadosMatriculaAlunoCEFParaImpressao In mep.Where(Function(x) Utils.EData(x.DataConclusao))
            Me.Imprime(m.PK_Matricula, pkAluno, identAluno.Nome, identAluno.Nascimento, tipoDoc, identAluno.OutroDocIdent, tipo, m.PK_Turma)
        Next

        ' All pages are added before this single publish, so one file holds every certificate; the
        ' access log is written only after publishing succeeds.
        _pdf = Me.PublishWithFileName(_send, tipo, extensao, NomeReduzidoRelatorio, False)
        SaveRGPDLog(New Integer() {pkAluno})

    End Sub

    Private Sub Imprime(pkMatricula As Integer, pkAluno As Integer, nomeAluno As String, dataNascimento As Date, tipodoc As String, doc As String, tipo As DownloadContentType, pkTurma As Integer)
        Dim info = New AlunoService().Get_DadosMoradaNaturalidade(pkAluno)
        Call New MatriculaService().VerificaAlunoCertificadoEscolar(pkMatricula)
        Dim d As New DALIDENT.IdentAluno(pkAluno)
        ' dto is used only for MyApp.Escola, which supplies the school's contact and management
        ' details printed on the certificate.
        Dim dto As New DTOReport
        Dim con As New CEF003_CertificadoFrequencia.Construtor With
            {.Concelho = info.Naturalidade.Concelho, .DataNascimento = dataNascimento.To_ddmmyyyy_ZeroPadded(),
            .EmailEscola = dto.MyApp.Escola.Email, .FaxEscola = dto.MyApp.Escola.Fax, .IDRelatorio = NomeReduzidoRelatorio,
            .NomeEscola = dto.MyApp.Escola.NomeImpressao, .NomeMae = d.Mae, .NomePai = d.Pai, .TelfEscola = dto.MyApp.Escola.Telefone,
            .TipoIdentificacao = tipodoc, .NumeroProcesso = d.NumeroProcesso, .NumeroIdentificacao = doc, .Nome = d.Nome,
            .Freguesia = dto.MyApp.Escola.Freguesia, .NomeServicos = dto.MyApp.Escola.TipoOrgaoGestao, .DesignacaoServicos = dto.MyApp.Escola.NomeOrgaoGestao,
            .NomeCurso = New CurriculosService().DaNomeCursoDaTurma(pkTurma)}
        Dim rel As New CEF003_CertificadoFrequencia.Relatorio(con)
        ' Each evaluated module becomes one formula row; grade and module number are printed as
        ' text, and a module without a date prints an empty date.
        Dim allM = ServiceCEF.GetTodosModulosAvaliados(pkMatricula)
        Dim lstF As New List(Of CEF003_CertificadoFrequencia.Formula)
        For Each m In allM
            lstF.Add(New CEF003_CertificadoFrequencia.Formula With {.Disciplina = m.Disciplina, .NomeMod = m.DescricaoModulo,
                                                                    .Nota = m.Nota.ToString, .NumeroMod = m.NumeroModulo.ToString,
                                                                    .Data = If(m.Data Is Nothing, "", m.Data.Value.To_ddmmyyyy_ZeroPadded)})
        Next
        rel.SetToReport(lstF)
        Me.AddPage(rel, tipo, False)

    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' Ids are made distinct so that a student is logged once; the list names birth date and
        ' identity document as the sensitive fields shown.
        If idsAlunos.HasItems Then
            Dim cls As New List(Of String)({"Data de nascimento", "Doc. Ident"})
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), cls, _entUtilizador))
        End If
    End Sub

End Class

Public Class AO_28F_2021
    Inherits AO_28_2021
    ''' <summary>
    ''' The base constructor runs first, so ButtonToolTip already holds the base text and gains the
    ''' suffix " final"; _isFinal is an inherited flag set only here.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO28F")
        Me.ButtonToolTip = Me.ButtonToolTip & " final"
        _isFinal = True
    End Sub
End Class
