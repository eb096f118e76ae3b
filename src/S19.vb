' Produces the secondary-school terms listing for the class held in the session report, and writes
' a personal-data access log for the students it includes. Print(send) stores the delivery mode
' and runs the private Print. That method captures the user entity, caller IP and view label,
' prints through ImprimeMapa019, then calls SaveRGPDLog. ImprimeMapa019 fills a Crystal report
' with ImprimeS019 data and either sends the PDF to the client or keeps the bytes and publishes
' them on the bus. It then appends the student ids it printed to _idsAlunos, which SaveRGPDLog
' uses.
Imports InovarMais.Core.Shared
Imports MembershipRolesProfiles.RGPD
Imports InovarServices
Imports InovarDal
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.Shared


Public Class S19
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Delivery mode for the next run. True streams the PDF to the client; False keeps it in _pdf
    ''' and publishes it. Print(send) sets it before every run.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' _entUtilizador, _ip, _vista and _idsAlunos are filled at the start of each run by the
    ''' private Print and read by SaveRGPDLog at its end, so they only describe the latest run.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _idsAlunos As List(Of Integer)


    ''' <summary>
    ''' Holds bytes only after a run with send False; a run that sends the file leaves whatever an
    ''' earlier run stored.
    ''' </summary>
    Public Shadows ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property

    Public Sub New()

        MyBase.New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S19")
        ButtonToolTip = "Listagem termos"
        ' A click always sends the file to the client; callers that want the bytes back use
        ' Print(False).
        Me.SetActionToPrintClick(Sub() Print(True))

    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False so callers get a complete map; then only Turma
    ''' and Aluno are marked as required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each x As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(x) = False
            Next

            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Aluno) = True

            Return dic
        End Get
    End Property

    Private Sub Print()

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador

        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        ' View label written to the log, the short report name followed by the tooltip text
        ' "Listagem termos".
        _vista = $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}"
        ' Reset on each run so the log covers only the students from this print.
        _idsAlunos = New List(Of Integer)

        ImprimeMapa019(SessionHelper.GetFromSession.Report.FK_Turma)


        ' Runs after printing so the log lists the students present in the report data.
        SaveRGPDLog(_idsAlunos)

    End Sub

#Region "Mapa 016"

    Private Sub ImprimeMapa019(idTurma As Integer)

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        Dim turma As New DALENSINOBASICO.Turma(idTurma)

        Dim alunos = New EnsinoSecundario.ImpressoesService().ImprimeS019(idTurma)

        Dim OrgaoGestao = ApplicationHelper.GetFromApplication.Escola.NomeOrgaoGestao

        Dim AnoLect = SessionHelper.GetFromSession.AnoLectivo.Texto
        Dim ano As String = ""
        ' Maps the class year id to its printed label, e.g. Fk_Ano 15 gives "11º". Any other value
        ' leaves the label empty.
        Select Case turma.Fk_Ano
            Case 14
                ano = "10º"
            Case 15
                ano = "11º"
            Case 16
                ano = "12º"
        End Select

        Using Motivo = New SEC016_Termos_A4


            ' Sub-report 0 carries the logo table and the school print name, and sub-report 1 the
            ' school contact details. The main report gets the header formulas and the student
            ' rows.
            Motivo.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Logo)
            Motivo.Subreports(0).SetFormula(Of String)("NomeEscola", ApplicationHelper.GetFromApplication.Escola.NomeImpressao)

            Motivo.SetFormula(Of String)("OrgaoGestao", OrgaoGestao)
            Motivo.SetFormula(Of String)("AnoLectivo", SessionHelper.GetFromSession.AnoLectivo.Texto)
            Motivo.SetFormula(Of String)("Ano", ano)
            Motivo.SetFormula(Of String)("Turma", turma.Designacao)

            Motivo.Database.Tables(0).SetDataSource(alunos)

            'Sub Report 1

            Motivo.Subreports(1).SetFormula(Of String)("NomeMod", "S19")
            Motivo.Subreports(1).SetFormula(Of String)("MoradaEscola",
                                                       ApplicationHelper.GetFromApplication.Escola.Morada & " - " & ApplicationHelper.GetFromApplication.Escola.CodigoPostal)
            Motivo.Subreports(1).SetFormula(Of String)("TelEscola", ApplicationHelper.GetFromApplication.Escola.Telefone)
            Motivo.Subreports(1).SetFormula(Of String)("FaxEscola", ApplicationHelper.GetFromApplication.Escola.Fax)
            Motivo.Subreports(1).SetFormula(Of String)("EmailEscola", ApplicationHelper.GetFromApplication.Escola.Email)

            ' With _send, the exported stream goes straight to the client as a download named
            ' after NomeReduzidoRelatorio. Otherwise the bytes are kept for the PDF property and
            ' published with the session id.
            If (_send) Then
                SendFile(Motivo.ExportToStream(ExportFormatType.PortableDocFormat),
                     NomeReduzidoRelatorio & ".pdf", DownloadContentType.Pdf)
            Else
                _pdf = Motivo.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray()
                Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, ".pdf", DownloadContentType.Pdf))
            End If

            Motivo.Close()

        End Using

        ' Collected after export, from the distinct FK_Aluno values of the same data the report
        ' was filled with.
        _idsAlunos.AddRange(alunos.Distinct("FK_Aluno"))

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

#End Region

#Region "RGPD"

    Private Sub SaveRGPDLog(idsAlunos As IEnumerable(Of Integer))

        ' Nothing is logged when no student was printed. The listed fields are the personal data
        ' the report shows, and the ids are deduplicated again before the entity lookup.
        If (idsAlunos.HasItems) Then

            Dim campos As New List(Of String) From {
                "Data de nascimento",
                "Doc. Ident"
        }
            RGPD_Helper.SaveRGPDLog(RGPD_Helper.BuildLog(_ip, _vista, InovarServices.RGPD_Helper.GetEntidadeFromAlunos(idsAlunos.Distinct.ToList), campos, _entUtilizador))
        End If

    End Sub

#End Region

End Class
