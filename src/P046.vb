' Reads the selected teacher id and name from the session's Report data and queries
' ImpressoesService for that teacher's rows in the school year. The rows are rendered into the
' P046 Crystal report, whose subreports receive the school logos and name. The result is kept in
' _pdf and then downloaded or published according to _send, which Print(send) sets only for the
' call it makes. Session and application state are fetched again at each use rather than held in
' locals.
Imports InovarProfissionalDAL

Imports InovarDal

Imports Gizmox.WebGUI.Forms
Imports InovarDalEnsinoSecundario
Imports InovarProfissionalDAL.DAL
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core
Imports InovarServices.CrystalReportsExtensions

''' <summary>
''' Report button for the yearly summarised hours of one teacher. The teacher comes from the
''' session's report selection, and the report is downloaded, or with Print(False) published for the caller.
''' </summary>
Public Class P046

    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Sets the flag for this run and restores True afterwards, so later clicks download.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)()

            ' One False entry per ReportDataNeeded member, so any lookup finds a value.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                'em principio não precisamos de dados nenhuns que já vêm da janela por defeito
                result(CType(item, ReportDataNeeded)) = False
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoRecorrente}
        End Get
    End Property

    ''' <summary>
    ''' Returns the last exported bytes, which are Nothing before the first run that finds rows.
    ''' </summary>
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

    ''' <summary>
    ''' AddressOf Print binds the parameterless overload, which clicks use.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P046"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P046")
        Me.ButtonToolTip = "Mapa Anual de Horas Sumariadas por Docente/Cargo"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        ' The wait cursor is set before the query, so each early exit has to restore it.
        Me.Cursor = Cursors.WaitCursor

        Dim dt As New DataTable
        Dim IDProfessor As Integer
        Dim NomeProfessor As String

        ' Id and name come from the session's Report selection. The id filters the query, and the
        ' name only labels the report.
        IDProfessor = SessionHelper.GetFromSession().Report.FK_Professor
        NomeProfessor = SessionHelper.GetFromSession().Report.Nome_Professor

        ' Rows are limited by teacher, school year, school, and the curricular-year and CodigoMISI
        ' settings.
        dt = ServicoImpressoes.ImprimirMapa46(IDProfessor,
                                     SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoInteiro,
                                     ApplicationHelper.GetFromApplication().Escola.ID,
                                     ApplicationHelper.GetFromApplication().Config_profissional.AnoCurricular123,
                                     ApplicationHelper.GetFromApplication().Escola_Profissional.CodigoMISI)

        ' With no rows, the method warns and stops without touching _pdf.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
            Exit Sub
        End If

        Using crpt As New P046_Mapa_Anual_Horas_Sumariadas_Docente_Cargo

            crpt.Database.Tables(0).SetDataSource(dt)
            crpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)
            crpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text formulas are single-quoted literals, and names pass through FazTexto before
            ' quoting.
            crpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication().Escola_Profissional.NomeImpressao) & "'"
            crpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'" ' AnoLectivo
            crpt.DataDefinition.FormulaFields("NomeDocente").Text = "'" & FazTexto(NomeProfessor) & "'" ' NomeDocente
            crpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P046'"
            crpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Unquoted, so the configured value is evaluated as a formula.
            crpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios

            ' Bytes are exported once and shared by _pdf and the delivery below.
            _pdf = crpt.ExportToStream([Shared].DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            If _send Then MyBase.SendFile(_pdf, "Mapa_Horas_Sumariadas_Cargo.pdf", [Shared].DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Horas_Sumariadas_Cargo", ".pdf", [Shared].DownloadContentType.Pdf))
        End Using
        ' Reached only after the report has been exported and disposed.
        Me.Cursor = Cursors.Default

    End Sub

End Class
