' Defines two report buttons. EB168 prints the access permissions of chosen profiles with a
' Telerik report, and EB169 prints a frequency certificate for each selected enrolment with
' Crystal Reports and logs the access to personal data. Both expose the same IAmReportButton
' members: a click or Print(send) runs the parameterless Print, which opens the pre-print dialog
' whose result reaches Print(conf). EB168 fills and publishes in FillReport. EB169 runs Generate
' on an ASyncTask, one page per enrolment, and SendReport then publishes and writes the RGPD log.
' EB169's request state is set in Print, filled by Generate and read by SendReport, so that order
' must hold.
Imports InovarMais.Reporting.Telerik
Imports Relatorios.Common
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarMais.Core.Shared
Imports Telerik.Reporting
Imports InovarMais.Reporting
Imports MembershipRolesProfiles.RGPD
Imports InovarAlunos.Relatorios.Crystal
Imports Relatorios.Alunos
Imports InovarServices.CrystalReportsExtensions
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions

#Region "Acessos"

Public Class EB168
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB168")
        Me.ButtonToolTip = "Listagem de permissões por perfil."
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub
#End Region

#Region " I am Report Button "

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf As Byte()

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so this button is tied to no NivelEnsino.
            Return {}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every key stays False and none is switched on, so this report asks for no student
            ' data.
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(value) = False
            Next
            Return ret
        End Get
    End Property

#End Region

#Region " Print "

    Private Sub Print()
        Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
        ' EscolhePerfis makes the dialog collect the profiles that FillReport later reads from
        ' PerfisAImprimir.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.EscolhePerfis)
    End Sub

    Private Sub Print(data As PrePrintDTO)
        ' The access view model is read from application state when the dialog returns, so the
        ' report reflects the permissions held there at that moment.
        Dim stuffToPass As New MyData With {
            .Conf = data,
            .VM = AcessoPorJanelaHelper.GetFromAppState().AcessoMenuVM
        }
        Me.FillReport(stuffToPass)
    End Sub

    Private Class MyData
        Inherits DTOReport
        Public VM As InovarServices.AcessoMenusAlunos.AcessoMenusViewModel
        Public Property Conf As PrePrintDTO
    End Class

    Private Sub FillReport(data As MyData)

        Dim acessos = data.VM
        Dim service = New Relatorios.Alunos.EB168_Perfis.Relatorio(New Relatorios.Alunos.EB168_Perfis.Construtor With {
            .IDRelatorio = Me.NomeReduzidoRelatorio
        })

        ' Only menu items whose parent menu starts with one of these three names are printed, and
        ' within each profile they are added in this order.
        Dim areas = New String() {"Área Docente", "Área Administrativa", "Área Gestão"}

        ' Profiles follow the order of DaListaPerfis and are limited to those chosen in the
        ' dialog. A chosen profile absent from that list prints nothing.
        For Each profile In acessos.DaListaPerfis().Where(Function(x) data.Conf.PerfisAImprimir.Contains(x))

            Dim conf = acessos.LoadListaConfiguracoesAcesso(profile)

            For Each area In areas

                ' The area is the text before the first "-" in DescMenuPai, trimmed. For example,
                ' "Área Docente - Sumários" gives "Área Docente" and matches, while a DescMenuPai
                ' without "-" is compared whole.
                For Each item In conf.Where(Function(x) Trim(Split(x.DescMenuPai, "-")(0)) = area)

                    service.AddSource(New Relatorios.Alunos.EB168_Perfis.Formula With {
                        .Perfil = profile,
                        .Menu = Trim(Split(item.DescMenuPai, "-")(0)),
                        .SubMenu = item.DescSubMenu,
                        .Leitura = item.SoLeitura,
                        .Criar = item.PCriar,
                        .Editar = item.PEditar,
                        .Apagar = item.PApagar
                    })
                Next
            Next

        Next

        ' Runs after every source has been added and before publishing.
        service.SetToReport()

        ' _send is passed through, and the returned bytes become the PDF property's value.
        _pdf = Me.PublishWithFileName(service, Me._send, DownloadContentType.pdf, ".pdf", Me.NomeReduzidoRelatorio)

    End Sub
#End Region

End Class

#End Region

#Region "Certificação"
Public Class EB169
    Inherits ButtonReport
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

#Region " Constructors "

    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB169")
        Me.ButtonToolTip = "Certificado de Frequência"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub
#End Region

#Region " I am Report Button "

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' These fields, with _idsAlunos, hold the RGPD log context of one print: they are set in
    ''' Print, extended in Generate and consumed in SendReport.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _idsAlunos As List(Of Integer)

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.OGB}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(value) = False
            Next
            ret(ReportDataNeeded.Aluno) = True
            ret(ReportDataNeeded.Alunos) = True
            Return ret
        End Get
    End Property

#End Region

#Region " Print "

    Private Sub Print()
        Bus.Publish(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))
        Dim session As SessionHelper = SessionHelper.GetFromSession()
        If session.Report.FK_Aluno = 0 AndAlso session.Report.Matriculas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        ' Captured before the dialog opens, so the log records the user, caller IP and report name
        ' of this click. _idsAlunos is reset so that one print does not log the students of a
        ' previous print.
        Me._entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        Me._ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        Me._vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        Me._idsAlunos = New List(Of Integer)

        ' The ModulosComNotas and Observacoes choices feed Listar and the Observacoes formula in
        ' Generate.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC,
                      PrePrint.Opcao.ModulosComNotas, PrePrint.Opcao.Observacoes)
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Dim stuffToPass As New DTOReport With {
                   .PrePrintConfis = conf
               }
        Dim async As New ASyncTask
        async.Run(Sub() Generate(stuffToPass), Sub() SendReport(conf))
    End Sub

    Private Sub Generate(data As DTOReport)
        ' Each selected enrolment key produces its own certificate page. With no enrolments, no
        ' page is added and _idsAlunos stays empty.
        For Each keyMatricula In data.MySession.Report.Matriculas.Keys
            Me.Generate(data, keyMatricula)
        Next
    End Sub

    Private Sub Generate(data As DTOReport, pkMatricula As Integer)
        Dim txCertificados = New InovarServices.EnsinoBasico.Impressao.EB169
        Dim txAlunos = New InovarServices.EnsinoBasico.AlunoService
        Dim gs = New InovarServices.GLOBAL_.AlunoService
        Dim gsUtil = New InovarServices.GLOBAL_.UtilService
        Dim ms = New InovarServices.EnsinoBasico.MatriculaService
        Dim ts = New InovarServices.EnsinoBasico.CurriculosService

        ' The student and the class both come from the enrolment, so a student with several
        ' selected enrolments gets several certificates.
        Dim pkAluno = ms.DaIDAlunoDaMatricula(pkMatricula)
        Dim pkTurma = ms.Get_PKTurma(pkMatricula)

        Dim moradaNaturalidade = txAlunos.Get_DadosMoradaNaturalidade(pkAluno)
        Dim curso = ts.DaCursoDaTurma(pkTurma)
        Dim identAluno = gs.DaDadosAlunoPeloPK(pkAluno)

        Dim notas = ""

        Using report As New EB169_CertificadoFrequenciaVocacional
            data.FillHeader(report.Subreports(0))
            ' notas is passed to Listar and afterwards placed in the Legenda formula.
            Using table = txCertificados.Listar(pkMatricula, data.PrePrintConfis.ModulosComNotas, notas)
                report.Database.Tables(0).SetDataSource(table)
            End Using

            report.SetFormula("NomeServicos", data.MyApp.Escola.NomeOrgaoGestao)
            report.SetFormula("DesignacaoServicos", data.MyApp.Escola.TipoOrgaoGestao)
            report.SetFormula("NomeEscola", data.MyApp.Escola.NomeImpressao)
            report.SetFormula("Nome", identAluno.Nome)
            report.SetFormula("NomePai", identAluno.Pai)
            report.SetFormula("NomeMae", identAluno.Mae)
            report.SetFormula("DataNascimento", identAluno.Nascimento.To_ddmmyyyy_ZeroPadded())
            report.SetFormula("Freguesia", moradaNaturalidade.Naturalidade.Freguesia)
            report.SetFormula("Concelho", moradaNaturalidade.Naturalidade.Concelho)
            report.SetFormula("TipoIdentificacao", gsUtil.DaTipoIdentificacao(identAluno.Id_TipoDocIdent, True))
            report.SetFormula("NumeroIdentificacao", identAluno.OutroDocIdent)
            report.SetFormula("NomeCurso", curso.Nome)
            report.SetFormula("NumeroProcesso", CStr(identAluno.NumeroProcesso))
            ' The signature date is the moment the page is generated, in the same format as the
            ' birth date.
            report.SetFormula("DataAssinatura", Now.To_ddmmyyyy_ZeroPadded())
            report.SetFormula("Observacoes", data.PrePrintConfis.Observacoes)
            report.SetFormula("Legenda", notas)

            data.FillFooter(report.Subreports(1), Me.NomeReduzidoRelatorio)

            Me.AddPage(report, data.PrePrintConfis.Formato)
        End Using

        ' The student id is recorded only after the page has been added, so the log lists students
        ' whose certificate was built.
        Me._idsAlunos.Add(pkAluno)
    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' Publishing happens before the log write.
        _pdf = Me.Publish(_send, conf, False)

        SaveRGPDLog(Me._idsAlunos)
    End Sub

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))
        ' The log is written only when students were collected. Distinct drops repeats when one
        ' student had several enrolments.
        If InovarServices.Extensions.HasItems(idsAlunos) Then
            ' Names the sensitive fields that the certificate prints: the birth date and the
            ' identification document.
            Dim dadosSensiveis = {
                "Data de nascimento",
                "Doc. Ident"
            }.ToList()

            RGPD_Helper.SaveRGPDLog(
                RGPD_Helper.BuildLog(Me._ip, Me._vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct().ToList()), dadosSensiveis, Me._entUtilizador))
        End If
    End Sub

#End Region

End Class

#End Region
