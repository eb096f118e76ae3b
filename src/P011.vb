' Builds the pupils' personal-data report for the class chosen in the session and delivers it
' either as a PDF download or as a message on the bus. The button click and the public Print(send)
' share one private routine. That routine reads the class rows, stops with a warning on an empty
' result, logs the distinct pupils through SaveRGPD, and then fills and exports the Crystal
' report.
Imports CrystalDecisions.Shared
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions

Public Class P011
    Inherits ButtonReport_Profissional
    Implements IAmReportButton, IHaveDadosSensiveis

#Region "Campos"

    ''' <summary>
    ''' True downloads the PDF and False publishes it on the bus. It starts True, so a button click
    ''' downloads, and it keeps the value from the last Print(send) call.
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

        NomeOriginalBotao = "P011"

        ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P011")
        ButtonToolTip = "Dados Pessoais dos Alunos"

        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

#Region "Métodos Públicos"

    ''' <summary>
    ''' Stores the output mode first, because the shared routine reads it only when exporting.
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
    ''' Every ReportDataNeeded value maps to False except Turma, the only input this report needs.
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

        ' Users with E_INOVAR set get no data, no log and no report.
        If SessionHelper.GetFromSession.User.E_INOVAR Then
            'Não gera o relatório

        Else
            'Tenho que ver qual é o user para depois imprimir
            Cursor = Cursors.WaitCursor

            '***************************
            'Mapa dos alunos inscritos
            '***************************

            'Busco os dados do aluno como por exemplo o nome da escola, etc...
            Dim PkTurma As Integer = SessionHelper.GetFromSession.Report.FK_Turma

            ' One row per pupil; the PKAluno column identifies each pupil for the log.
            dtUser = ServicoImpressoes.ImprimirRelacaoAlunosTurma(PkTurma)

            ' An empty class stops here. The cursor is restored before the warning, and neither
            ' the log nor the report is produced.
            If dtUser.Rows.Count = 0 Then
                Cursor = Cursors.Default
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
                Exit Sub
            End If

            ' Repeated PKAluno values are reduced to one each. Logging happens before the report
            ' is built, so a later rendering error still leaves the log entry in place.
            Dim ListaAlunos As List(Of Integer) = dtUser.Distinct("PKAluno").ToList

            SaveRGPD(ListaAlunos)

            Dim NomeCurso = ServicoCurso.DaNomeCursoPelaTurma(PkTurma)

            Using rpt As New P11_Dados_Aluno
                '***********************************************************
                'O NOME DO DATASET DO RELATÓRIO TEM DE SER IGUAL A TABELA...
                '***********************************************************
                rpt.Database.Tables(0).SetDataSource(dtUser)
                ' Both subreports receive the application's logo table; the class name is looked
                ' up inline further down rather than beforehand.
                rpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
                rpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)

                ' Single quotes make each value a Crystal string literal. School, course and class
                ' names pass through FazTexto, while the period and school year do not.
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"

                rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(PkTurma) & "'"
                rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(PkTurma, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)) & "'"
                rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"

                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P011'"

                rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"

                rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios) & "'"

                ' If the setting converts to Nothing, an empty string becomes the formula text.
                rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios), "") 'Empresa licenciada para instalação e comercialização do programa

                ' SendFile receives the export stream named Dados_Aluno.pdf, whereas the bus
                ' message carries a byte array with the name and extension given separately.
                If _send Then
                    SendFile(rpt.ExportToStream(DownloadContentType.PDF.ToCrystalFormat), "Dados_Aluno.pdf", DownloadContentType.PDF)
                Else
                    Bus.Publish(New Msg.ImprimeRelatorio(SessionId, rpt.ExportToStream(ExportFormatType.PortableDocFormat).ToByteArray(8192), "Dados_Aluno", ".pdf", DownloadContentType.PDF))
                End If
            End Using

            Cursor = Cursors.Default

        End If
    End Sub

    ''' <summary>
    ''' Saves a single RGPD log entry for the print. It is built from the caller IP, the
    ''' caption-tooltip report name, the pupil entities for the given keys, the listed personal
    ''' fields and the session user.
    ''' </summary>
    Private Sub SaveRGPD(LFKAlunos As List(Of Integer))
        ' Params
        Dim lsCamposAlterados As List(Of String) = {"Data Nascimento", "Código Postal", "Nacionalidade", "Número Identificação", "NIF", "NISS", "Nº Utente",
                                                    "Escalão Abono Familia", "Escalão Ase", "Telémovel", "Email"}.ToList

        ' Get alunos
        Dim lsEntidades As List(Of MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade) = InovarServices.RGPD_Helper.GetEntidadeFromAlunos(LFKAlunos)

        ' Build log
        Dim lsLogs As New List(Of MembershipRolesProfiles.RGPD.RGPD_Log)

        Dim RelatorioImpresso As String = NomeReduzidoRelatorio & "-" & NomeExtensoRelatorio

        lsLogs.Add(RGPD_Helper.BuildLog(General.GetCallerIP(Me), RelatorioImpresso, lsEntidades, lsCamposAlterados, RGPD_Helper.GetEntidadeUtilizador(SessionHelper.GetFromSession.User)))

        ' Save log
        If lsLogs.Any Then InovarServices.RGPD_Helper.SaveRGPDLogsAsParallel(lsLogs)
    End Sub

#End Region
End Class
