' Builds the guardians' personal-data report for the class chosen in the session and delivers it
' either as a PDF download or as a message on the bus. The constructor makes the private Print
' routine the click handler, and the public Print(send) sets the output mode before running that
' same routine. Before rendering, the distinct guardian keys in the fetched rows are written to
' the RGPD log through SaveRGPD. The shared GetDados builds a separate data package from the same
' query plus a direct SQL lookup of the class's representative guardians, without touching the
' report or the log.
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions
Imports Relatorios.Alunos.EB062

Public Class P010
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Campos"

    ''' <summary>
    ''' Picks the output at the end of Print: True sends the PDF as a file download, False publishes
    ''' it on the bus. It starts True, so a plain button click downloads, and it keeps whatever the
    ''' last Print(send) call set.
    ''' </summary>
    Private _send As Boolean = True

    Private _pdf As Byte()
    Private ServicoImpressoes As New ImpressoesService
    Private ServicoTurma As New TurmaService
    Private ServicoCurso As New CursoService

#End Region

#Region "Construtor"

    Public Sub New(nomeMenu As String)
        ' obter nomenclaturas

        NomeOriginalBotao = "P010"

        ' The caption comes from the school service, given the menu name and the report code. It
        ' also serves as the short report name in the RGPD log.
        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P010")
        ButtonToolTip = "Dados pessoais dos encarregados de educação"

        ' Clicking runs the parameterless Print, which uses the current _send value.
        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' The flag must be stored before the shared routine runs, because Print reads it only when
    ''' choosing the output.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#End Region

#Region "Propriedades"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText

        End Get
    End Property

    ''' <summary>
    ''' Sets every ReportDataNeeded value to False and then only Turma to True, so the result has
    ''' one entry per enum value and a class is the only input asked for.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim currentData As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each data As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                currentData(data) = False
            Next

            currentData(ReportDataNeeded.Turma) = True

            Return currentData
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region

#Region "Métodos Privados"

    Private Sub Print()
        'Variáveis
        Dim dtUser = New DataTable
        Dim dstUser As New DataSet

        ' A session user with E_INOVAR set gets nothing: no data is read, no log is written and
        ' the cursor is not changed.
        If SessionHelper.GetFromSession.User.E_INOVAR Then
            'Não gera o relatório

        Else
            'Tenho que ver qual é o user para depois imprimir
            Cursor = Cursors.WaitCursor

            'Busco os dados da turma como por exemplo o nome da turma, etc...
            Dim PkTurma As Integer = SessionHelper.GetFromSession.Report.FK_Turma
            Dim NomeTurmaSelect As String = ServicoTurma.DaNomeDaTurma(PkTurma, ApplicationHelper.GetFromApplication().Config_profissional.AnoCurricular123)
            ' The PKEE column of these rows is what identifies each guardian for the log.
            dtUser = ServicoImpressoes.ImprimirRelacaoEncarregadosEducacao(PkTurma)

            ' The log is written only when rows exist; an empty table still produces and delivers
            ' a report, just without data rows. Repeated PKEE values are reduced to one each, so a
            ' guardian of two pupils is logged once.
            If dtUser.Rows.Count > 0 Then
                'Save to rgpd log
                Dim ListaAlunos As List(Of Integer) = dtUser.Distinct("PKEE").ToList

                SaveRGPD(ListaAlunos)
            End If


            Dim NomeCurso As String
            NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(PkTurma)

            Using rpt As New P10_Dados_Encarregado_Educ
                rpt.Database.Tables(0).SetDataSource(dtUser)
                ' Both subreports are fed the same logo table; subreport 0 also receives the
                ' school, course and period headings, and subreport 1 the model code and licensing
                ' lines.
                rpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
                rpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
                ' Each value is wrapped in single quotes so Crystal reads it as a string literal.
                ' Names go through FazTexto first, while AnoInicioFim and AnoLectivo are inserted
                ' as returned.
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"

                rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(PkTurma) & "'"
                rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurmaSelect) & "'"
                rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"

                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P010'"

                rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"

                rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios) & "'"

                ' If the setting converts to Nothing, an empty string is used as the formula text.
                rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios), "") 'Empresa licenciada para instalação e comercialização do programa

                ' With _send the export stream goes to SendFile as Dados_Encarregado_Educ.pdf;
                ' otherwise it is copied to a byte array and published with the name and extension
                ' as separate values.
                If _send Then
                    SendFile(rpt.ExportToStream(DownloadContentType.PDF.ToCrystalFormat), "Dados_Encarregado_Educ.pdf", DownloadContentType.PDF)
                Else
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, rpt.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(8192), "Dados_Encarregado_Educ", ".pdf", DownloadContentType.PDF))
                End If
            End Using

            Cursor = Cursors.Default

        End If

    End Sub

#Region "Obter Dados"

    Public Class Dados
        Public Property Construtor As Construtor
        Public Property DadosReport As List(Of Formula)
        Public Property Ids As List(Of Integer)
    End Class

    ''' <summary>
    ''' Shared, so it runs without a button or session: it creates its own service, and the caller
    ''' supplies the school year text and class name.
    ''' </summary>
    Public Shared Function GetDados(PkTurma As Integer, AnoLetivoTexto As String, Turma As String) As Dados
        Dim servico As New InovarProfissionalDAL.DAL.ImpressoesService()
        Dim dtDados As DataTable

        dtDados = servico.ImprimirRelacaoEncarregadosEducacao(PkTurma)

        ' Renames two columns to names without spaces or symbols before the table is converted
        ' into Formula objects below.
        dtDados.Columns("Nº processo").ColumnName = "NProcesso"
        dtDados.Columns("E-mail").ColumnName = "Email"

        ' Dados do encarregado de educação
        Dim sqlEE As String = "select distinct Nome, Telemovel, Telefone " &
                              "from M_Matricula " &
                              "join D_EncarregadoEducacao on EncarregadoEducacao = PK_EncarregadoEducacao " &
                              "join M_LinhaMatricula on PK_Matricula = FK_Matricula " &
                              "join M_OfertaTurno on FK_OfertaTurno = PK_OfertaTurno " &
                              "join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular " &
                              "where RepresentantePais = 1 And FK_Turma = @PkTurma"

        ' Lists the distinct name and phone combinations of guardians marked RepresentantePais = 1
        ' in this class, with the class key passed as a parameter. There is no ORDER BY, so the
        ' database decides which rows come first.
        Dim dtEE As DataTable = SQL.Q(BdItem.Inovar, sqlEE, SQL.Parameter(Of Integer)("PkTurma", PkTurma))

        Dim construtor As New Construtor With {.AnoLetivo = AnoLetivoTexto,
                                               .Turma = Turma}


        Dim REE As String = ""
        Dim REE2 As String = ""
        Dim ContactoEE As String = ""
        Dim ContactoEE2 As String = ""

        ' Only the first two rows are used. With no rows, all four values stay empty strings; with
        ' one row, the second name and contact stay empty.
        If dtEE.Rows.Count >= 1 Then
            REE = DataRows.Try(dtEE.Rows(0), "Nome")

            ' Mobile and landline are joined with a slash after dropping blank ones: values A and
            ' B give A/B, A with a blank landline gives A, and two blanks give an empty string.
            ContactoEE = String.Join("/", {DataRows.Try(dtEE.Rows(0), "Telemovel"),
                                           DataRows.Try(dtEE.Rows(0), "Telefone")}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
        End If

        If dtEE.Rows.Count >= 2 Then
            REE2 = DataRows.Try(dtEE.Rows(1), "Nome")

            ContactoEE2 = String.Join("/", {DataRows.Try(dtEE.Rows(1), "Telemovel"),
                                            DataRows.Try(dtEE.Rows(1), "Telefone")}.Where(Function(x) Not String.IsNullOrWhiteSpace(x)))
        End If

        construtor.RepresentanteEncarregadoEducacao = REE
        construtor.RepresentanteEncarregadoEducacao2 = REE2
        construtor.ContactoEE = ContactoEE
        construtor.ContactoEE2 = ContactoEE2

        Dim DadosReport As List(Of Formula) = dtDados.ToTypedList(Of Formula)()

        dtDados.Dispose()

        Return New Dados With {.Construtor = construtor, .DadosReport = DadosReport, .Ids = dtDados.Distinct("PKEE")}
    End Function

#End Region

    ''' <summary>
    ''' Writes one RGPD log entry for the whole print. It records the caller's IP, the report name
    ''' as caption-tooltip, the guardian entities for the given keys, the fixed list of fields the
    ''' report exposes and the current session user.
    ''' </summary>
    Private Sub SaveRGPD(LFKEE As List(Of Integer))
        ' Params
        Dim lsCamposAlterados As List(Of String) = {"Telefone", "Telémovel", "Email", "Morada", "Código Postal"}.ToList

        ' Get Encarregados de educação
        Dim lsEntidades As List(Of MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadesEncEduProfissional(LFKEE)

        ' Build log
        Dim lsLogs As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)

        Dim RelatorioImpresso As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio

        lsLogs.Add(RGPD_Helper.BuildLog(General.GetCallerIP(Me), RelatorioImpresso, lsEntidades, lsCamposAlterados, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        ' Save log
        If lsLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(lsLogs)
    End Sub


#End Region

End Class
