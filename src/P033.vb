' Builds a per-class PDF report from the rows returned by ImprimirMapaComparativoModulos, with the
' course name, class name and course years in its header. The constructor records whether the
' button came from the reports menu. Print uses that to choose where the class id comes from: the
' session Report selection, or the class the professional report session resolves for the current
' school year text. Print then queries the rows and stops with a warning when there are none.
' Otherwise it fills the Crystal Reports document and either downloads the PDF or publishes it on
' the bus, depending on _send.
Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.CrystalReports.Engine
Imports EnsinoBasico.Msg
Imports InovarProfissionalDAL.DAL



Public Class P033
    Inherits ButtonReport_Profissional
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Fixed at construction; it only decides which session source Print uses for the class id.
    ''' </summary>
    Private _VeioDoMenuRelatorios As Boolean = False
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ' --------------- Construtor -----------------------
    Public Sub New(ByVal nomeMenu As String, ByVal VeioDoMenuRelatorios As Boolean)
        NomeOriginalBotao = "P033"
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P033")
        Me.ButtonToolTip = "Mapa Comparativo de Horas Previstas/Leccionadas"

        _VeioDoMenuRelatorios = VeioDoMenuRelatorios

        SetActionToPrintClick(AddressOf Print)

    End Sub

    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' Set before the private Print runs, because _send is read only at the final export step.
        _send = send

        Me.Print()
    End Sub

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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each d As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                data.Item(d) = False
            Next

            ' Only Turma is flagged; every other ReportDataNeeded entry stays False.
            data.Item(ReportDataNeeded.Turma) = True

            Return data

        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Cursos_Profissionais}
        End Get
    End Property

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    Private Sub Print()

        Dim Data As New DataTable
        Dim NomeTurma As String
        Dim _SessionInfo As SessionHelper = SessionHelper.GetFromSession
        Dim _HelperContextoWeb As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' The wait cursor is set before the queries, and both exit paths (the empty-result warning
        ' and the end of the method) restore the default cursor.
        Me.Cursor = Cursors.WaitCursor

        ' ----------- Obtem Qual o IDTurma ---------------
        Dim IDTurma As Integer = 0
        ' From the reports menu the class is FK_Turma of the session Report. Otherwise it is
        ' looked up by AnoLectivoTexto, for example the class that the professional report session
        ' holds for the current year text.
        If _VeioDoMenuRelatorios = True Then
            IDTurma = SessionHelper.GetFromSession.Report.FK_Turma
        Else
            IDTurma = _SessionInfo.ReportProfissional.GetIdTurmaPeloAnoLetivo(_SessionInfo.AnoLectivoProfissional.AnoLectivoTexto)
        End If
        ' The class name is resolved before the data query, so this lookup runs even when the
        ' query later returns no rows.
        NomeTurma = ServicoTurma.DaNomeDaTurma(IDTurma, _HelperContextoWeb.Config_profissional.AnoCurricular123)

        ' ------------ Obtem Dados para o Mapa --------------------

        Data = ServicoImpressoes.ImprimirMapaComparativoModulos(IDTurma,
                                                          _HelperContextoWeb.Escola.ID,
                                                          _SessionInfo.AnoLectivoProfissional.AnoLectivoInteiro,
                                                          _HelperContextoWeb.Config_profissional.ConfigOrdemNAturalModulos,
                                                          _HelperContextoWeb.Escola_Profissional.CodigoMISI
                                                          )

        ' An empty result ends the method before the course name query and before any document is
        ' created.
        If Data.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub

        End If

        ' ----------- Obtem Nome do Curso -----------------
        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)

        ' ----------- Inicializa o documento crystal para exportar --------------------
        Using documento As New P033_Mapa_Comparativo_Horas_Previstas_Dadas
            ' --- Não não se pode associar diretamente a TBDados.Fill(dtDados), pois perdem-se alguns campos! --
            documento.Database.Tables(0).SetDataSource(Data)

            '   --------- Atribui Informação dos Subtotais -------------
            documento.Subreports.Item(0).Database.Tables(0).SetDataSource(_HelperContextoWeb.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Both subreports receive the school's logo table; subreport 0 then gets the header
            ' fields and subreport 1 the footer fields.
            documento.Subreports.Item(1).Database.Tables(0).SetDataSource(_HelperContextoWeb.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Formula text is Crystal formula syntax, so each string value is wrapped in single
            ' quotes to form a string literal.
            documento.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(_HelperContextoWeb.Escola_Profissional.NomeImpressao) + "'"
            documento.Subreports.Item(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" + UtilsProfissional.FazTexto(NomeCurso) + "'"
            ' The course start and end years are queried here, during document setup, rather than
            ' with the other lookups above.
            documento.Subreports.Item(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" + ServicoTurma.DaAnoInicioFimCurso(IDTurma) + "'"
            documento.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" + _SessionInfo.AnoLectivoProfissional.AnoLectivoTexto + "'"
            documento.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" + UtilsProfissional.FazTexto(NomeTurma) + "'"
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P033'"
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" + UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) + "'"
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _HelperContextoWeb.Config_profissional.NomeEmpresaNosRelatorios & "'"
            ' The Boolean is converted by Visual Basic to "True" or "False", which the formula
            ' reads as a Boolean literal.
            documento.Subreports.Item(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = _HelperContextoWeb.Config_profissional.MostraLicencaNosRelatorios

            ' ----------- Envia o Relatorio ------------------
            If _send = True Then
                ' With _send True, the PDF stream is handed to SendFile as a download with a fixed
                ' name. Otherwise the PDF bytes go out in an ImprimeRelatorio message tagged with
                ' the session id.
                Dim contentType = DownloadContentType.Pdf
                Dim rptStream = documento.ExportToStream(contentType.ToCrystalFormat)
                SendFile(rptStream, "Comparativo_Horas_Previstas_Dadas.pdf", contentType)

            Else
                Bus.Publish(New ImprimeRelatorio(Me.SessionId, documento.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat).ToByteArray(8192), "Comparativo_Horas_Previstas_Dadas", ".pdf", DownloadContentType.Pdf))

            End If
        End Using

        ' Runs after the Using block has disposed the report document, restoring the cursor set at
        ' the start.
        Me.Cursor = Cursors.Default


    End Sub

End Class
