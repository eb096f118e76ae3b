' Builds the general listing of profissional-course students as a Crystal Reports document and
' exports it to PDF. Print fetches the listing for the session's school year, the application's
' school and its curricular-year setting, and records an RGPD access log for the listed students.
' It then fills the report's main table, both subreports and their formula fields. Finally it
' either sends the file or publishes it on the bus, depending on _send.
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarDal.DataStructRegular
Imports InovarDal.DataStructRegular.DadosPessoaisSISE
Imports InovarProfissionalDAL.DAL
Imports InovarDal.DataStructRegular.EnsinoSecundario_Profissional
Imports InovarDal.DataStructRegular.Profissional
Imports MembershipRolesProfiles.RGPD
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions

Public Class P001
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

    Private _pdf As Byte()

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    Private _send As Boolean = True
    Dim ServicoImpressoes As New ImpressoesService


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Call Print()
        ' Restores the default so that a later button click, which calls Print() directly, sends
        ' the file again.
        _send = True
    End Sub

    Public Sub New(nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P001"
        Me.ButtonToolTip = "Listagem geral de alunos do ensino profissional"

        ' NomeOriginalBotao ("P001") fills both the original-name and the text arguments of the
        ' certified-name lookup.
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' No ReportDataNeeded item is switched on, so the listing does not depend on any
            ' selection held in session.Report.
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each rep As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(rep) = False
            Next
            Return res
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.EnsinoProfissional}
        End Get
    End Property
    Private Sub Print()

        ' Users flagged E_GALMELIO get no output. Print returns before any data is read.
        If SessionHelper.GetFromSession.User.E_INOVAR Then

            Exit Sub
        End If
        Dim session As SessionHelper = SessionHelper.GetFromSession
        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication


        Me.Cursor = Cursors.WaitCursor

        ' The query is scoped only by the integer school year, the school's ID and the configured
        ' AnoCurricular123 value; no class or discipline from the session narrows it.
        Dim dt As DataTable = ServicoImpressoes.ImprimirListagemGeralAlunosProfissional(session.AnoLectivoProfissional.AnoLectivoInteiro,
                                                                                        myApp.Escola.ID,
                                                                                        myApp.Config_profissional.AnoCurricular123)
        ' An RGPD log is written only when rows came back. Distinct("PKAluno") reduces the rows to
        ' one key per student, so a student on three rows is logged once.
        If dt.Rows.Count > 0 Then SaveRGPD(dt.Distinct("PKAluno"))
        Using r As New P01_List_Alunos_Prof
            ' Subreports are addressed by position, 0 and 1, and each gets the school's logo
            ' table, so their order in the report definition matters.
            r.Database.Tables(0).SetDataSource(dt)

            r.Subreports.Item(0).Database.Tables(0).SetDataSource(myApp.Escola_Profissional.LogotiposRelatoriosDataTable)
            r.Subreports.Item(1).Database.Tables(0).SetDataSource(myApp.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Formula fields take formula text, so string values are wrapped in single quotes to
            ' become string literals.
            r.Subreports.Item(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(myApp.Escola_Profissional.NomeImpressao) & "'"

            r.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & session.AnoLectivoProfissional.AnoLectivoTexto & "'"


            r.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'" & "Mod. " & "P001" & "'"

            r.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(myApp.Config_profissional.LicenciadoNosRelatorios) & "'"
            ' The company name also passes through FazTexto before quoting.
            r.Subreports(1).DataDefinition.FormulaFields("Empresa").Text() = "'" & UtilsProfissional.FazTexto(myApp.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' This value is not quoted: concatenating with "" turns the Boolean into True or False
            ' text, which the formula reads as a Boolean literal.
            r.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = myApp.Config_profissional.MostraLicencaNosRelatorios & ""

            ' Always exported as PDF under a fixed file name; sent when _send is True, else handed to the bus.
            _pdf = r.ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            If _send Then SendFile(_pdf, "Listagem_Alunos.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Listagem_Alunos", ".pdf", DownloadContentType.Pdf))
        End Using

        Me.Cursor = Cursors.Default
    End Sub


    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))

        ' The log records Nome and Idade as the personal fields shown, and ties the access to the
        ' caller's IP address and the signed-in user.
        Dim CamposImportantes = {"Nome", "Idade"}.ToList
        Dim IPAddress = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        Dim EntidadeAluno = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)
        Dim LogsToAdd As New List(Of RGPD_Log)
        ' The report is named short-dash-long, so ButtonText "P001" gives "P001-Listagem geral de
        ' alunos do ensino profissional".
        Dim nome = Me.NomeReduzidoRelatorio & "-" & Me.NomeExtensoRelatorio
        LogsToAdd.Add(RGPD_Helper.BuildLog(IPAddress, nome,
                                           EntidadeAluno,
                                           CamposImportantes,
                                           RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))


        If LogsToAdd.Any Then Call InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LogsToAdd)
    End Sub
End Class
