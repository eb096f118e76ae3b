' Builds the list of teachers for the class selected in the session as a Crystal Reports PDF, with
' or without their contacts. Print asks whether to include contacts and, through the Yes/No
' callbacks, passes the answer to Imprime. Imprime fetches the rows, writes a data-protection
' access log when contacts are shown, fills the report and its two subreports, and exports. The
' _send flag, set by Print(send), decides whether the bytes go out as a download or onto the
' message bus, and the last export stays in _pdf for the PDF property. Print may switch the
' class-director label in _TituloDT before Imprime reads it.
#Region "Imports"

Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DALIDENT
Imports InovarServices
Imports Relatorios.Profissional
Imports Report = Relatorios.Profissional.Report
Imports MembershipRolesProfiles.RGPD

#End Region

Public Class P007
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Read by Imprime to choose between a SendFile download (True) and publishing a
    ''' Msg.ImprimeRelatorio on the bus (False).
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes of the most recent export, returned by PDF; Nothing until Imprime has run at least
    ''' once.
    ''' </summary>
    Private _pdf() As Byte
    Private ServicoImpressoes As New DAL.ImpressoesService
    Private ServicoCurso As New DAL.CursoService
    Private ServicoTurma As New DAL.TurmaService

#Region "Constructors"

    ''' <summary>
    ''' Registers the button under the code P007. Its caption comes from EscolaService for the given
    ''' menu name, its tooltip doubles as the report's long name, and clicks are routed to Print.
    ''' </summary>
    Sub New(nomeMenu As String)

        NomeOriginalBotao = "P007"


        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P007")
        Me.ButtonToolTip = "Relação de professores"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

    ''' <summary>
    ''' Entry point for callers that print without a click. It stores the delivery choice before
    ''' starting the normal prompt flow, so Imprime sees it when it runs later from the prompt's
    ''' callback.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "Implementations"

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh dictionary on every read with each ReportDataNeeded value mapped to False, so
    ''' the caller supplies none of the optional data; Imprime takes the class from the session
    ''' instead.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each dataOption As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                result(dataOption) = False
            Next

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Limits the button to the professional teaching level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

#End Region

#Region "P007 - Listagem de professores"

    ''' <summary>
    ''' Nothing is printed when the session user's E_GALMELIO is True. Every other user gets the
    ''' contacts prompt.
    ''' </summary>
    Private Sub Print()

        Dim sessao As SessionHelper
        sessao = SessionHelper.GetFromSession()

        ' Only users whose E_INOVAR flag is False get the prompt; for any other user the method
        ' ends here and no report is built.
        If sessao.User.E_INOVAR = False Then
            Dim appHelper As ApplicationHelper
            appHelper = ApplicationHelper.GetFromApplication()

            ' Schools whose NIF is in this list get the label Orientador(a) Educativo(a) instead
            ' of Diretor(a) de Turma. Nothing resets _TituloDT, so the changed label stays for
            ' later prints from the same instance.
            Dim listaNIFs = UtilsProfissional._ListaNIFsEscolasContextoEmpresarial

            If listaNIFs.Contains(appHelper.Escola_Profissional.NIF) Then
                _TituloDT = "Orientador(a) Educativo(a):"
            End If

            ' The answer arrives through the callbacks: Yes builds the version with contacts, No
            ' the version without.
            MyMsg.YN("Imprimir contactos?", "Impressão", AddressOf OpcaoSim, AddressOf OpcaoNao)
        End If
    End Sub

    Private Sub OpcaoSim()
        Imprime(True)
    End Sub

    Private Sub OpcaoNao()
        Imprime(False)
    End Sub

    ''' <summary>
    ''' Label printed before the class director's name through the TituloDT formula; Print may
    ''' replace it before the prompt appears.
    ''' </summary>
    Private _TituloDT As String = "Diretor(a) de Turma:"
    ''' <summary>
    ''' Receives the contacts choice from the prompt callbacks. It reads the class id from the
    ''' session report, fetches the teacher rows, logs contact access when needed, picks the layout,
    ''' fills the report and subreports, then exports to PDF and delivers.
    ''' </summary>
    Private Sub Imprime(ImprimeContactos As Boolean)
        Dim d As New DataTable
        Dim DsPrincipal = New DataSet()
        Me.Cursor = Cursors.WaitCursor

        Dim IDTurma = SessionHelper.GetFromSession.Report.FK_Turma

        Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(IDTurma, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)


        ' The second argument is the value of the formula for minutes per teaching period, passed
        ' straight through to the query.
        d = ServicoImpressoes.ImprimirRelacaoProfessoresTurma(IDTurma, UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo)

        ' The access log is written only when there are rows and contacts were requested. An empty
        ' table still produces a report, just without a log entry.
        If d.Rows.Count > 0 Then

            If ImprimeContactos Then
                ' Distinct PKProfessor values, so a teacher listed on several rows is logged once;
                ' e.g. rows for teachers 5, 5 and 9 give the list {5, 9}.
                Dim LFKDocentes As List(Of Integer) = CType(InovarMais.Core.Extensions.Data.DataTables.Distinct(d, "PKProfessor"), IEnumerable(Of Integer)).ToList


                'Save RGPD Logs
                SaveRGPD(LFKDocentes)

            End If
        End If


        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        Dim rep As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

        ' P07a is the layout used when contacts were requested and P07 otherwise; both are fed the
        ' same table d.
        If ImprimeContactos Then
            rep = New P07a_Relacao_Professores_Turma
        Else
            rep = New P07_Relacao_Professores_Turma
        End If

        ' Using disposes the report document when the export finishes or an exception leaves the
        ' block.
        Using rep

            rep.Database.Tables(0).SetDataSource(d)

            ' Both subreports read the school's logo table. Subreport 0 then gets the school,
            ' course and years, and subreport 1 the model code and licensing fields.
            rep.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            rep.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)

            'Label informação da Escola
            rep.Subreports(0).DataDefinition.FormulaFields _
               ("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            ' Formula values are wrapped in single quotes so Crystal reads them as string
            ' literals; free text goes through FazTexto first.
            rep.Subreports(0).DataDefinition.FormulaFields _
              ("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            rep.Subreports(0).DataDefinition.FormulaFields _
               ("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"


            ' The class record supplies the ids of the class director and the course director, and
            ' each is loaded as a Professor so its name can be printed.
            Dim turma As New DAL.Turma(IDTurma)
            Dim directorTurma As New Professor(turma.Fk_ProfessorDirectorTurma)
            Dim directorCurso As New Professor(turma.Fk_ProfessorDirectorCurso)


            rep.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            rep.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rep.DataDefinition.FormulaFields("DirectorTurma").Text = "'" & UtilsProfissional.FazTexto(directorTurma.Nome) & "'"
            rep.DataDefinition.FormulaFields("DirectorCurso").Text = "'" & UtilsProfissional.FazTexto(directorCurso.Nome) & "'"
            ' _TituloDT is inserted without FazTexto; it only ever holds one of the two fixed
            ' labels.
            rep.DataDefinition.FormulaFields("TituloDT").Text = "'" & _TituloDT & "'"

            'Classificação documental
            rep.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P007'"
            rep.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            rep.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Concatenating with an empty string turns the setting into text without quotes, so
            ' the formula gets a value rather than a string literal; e.g. True becomes the formula
            ' True.
            rep.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios & ""

            ' The export is kept in _pdf before delivery, so PDF returns the same bytes that were
            ' sent or published.
            _pdf = rep.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.Pdf)).ToByteArray
            ' Print returns before this runs, so the flag is set back here, after use.
            If _send Then SendFile(_pdf, "Relacao_Professores_Turma.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Relacao_Professores_Turma", ".pdf", DownloadContentType.Pdf))
            _send = True
        End Using

        ' The wait cursor set at the start is restored only here, after delivery.
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Writes one data-protection log entry recording that the email and phone fields of the listed
    ''' teachers were shown to the current user.
    ''' </summary>
    Private Sub SaveRGPD(LFKDocentes As List(Of Integer))
        Dim LinfoAccedida As New List(Of String) From {"Email", "Telefone", "Telémovel"}
        Dim LEntidades = InovarServices.RGPD_Helper.GetEntidadeFromDocentes(LFKDocentes)

        Dim LRGPD_Log As New List(Of RGPD_Log)
        ' The action text joins the short and long report names; e.g. a caption P007 gives
        ' "P007-Relação de professores".
        Dim accao = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio

        ' The entry holds the caller's IP, the action, the entities derived from the teacher ids,
        ' the fields accessed, and the entity of the logged-in user.
        LRGPD_Log.Add(RGPD_Helper.BuildLog(InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me), accao, LEntidades, LinfoAccedida, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        If LRGPD_Log.Any Then
            InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(LRGPD_Log)
        End If
    End Sub

#End Region

End Class
