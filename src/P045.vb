' Reads the selected role id and name from the session and asks ImpressoesService for that role's
' rows in the school year. The rows go into the P045 Crystal report, and its two subreports
' receive the school logos and the labelling fields. The exported bytes are kept in _pdf, readable
' through PDF. They are then either downloaded or published, depending on _send, which Print(send)
' sets for one run only.
Imports InovarProfissionalDAL

Imports InovarDal

Imports Gizmox.WebGUI.Forms
Imports InovarDalEnsinoSecundario
Imports InovarProfissionalDAL.DAL
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core
Imports InovarServices.CrystalReportsExtensions

''' <summary>
''' Report button for the yearly summarised hours of one role. The role comes from the session's
''' report selection, so there is no dialog. The report is downloaded, or with Print(False) published for the caller.
''' </summary>
Public Class P045
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, and Print(False) clears it only for that one call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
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

            ' One False entry per ReportDataNeeded member, so any lookup by the caller finds a
            ' value.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                'em principio não precisamos de dados nenhuns que já vêm da janela por defeito
                result(CType(item, ReportDataNeeded)) = False
            Next

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Lists only EnsinoRecorrente as the teaching level this report applies to.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.EnsinoRecorrente}
        End Get
    End Property

    ''' <summary>
    ''' Holds the last exported report, and is Nothing until a run produces one.
    ''' </summary>
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService

    ''' <summary>
    ''' AddressOf Print binds the parameterless overload, so a click prints with the current _send,
    ''' normally True.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P045"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P045")
        Me.ButtonToolTip = "Mapa Anual de Horas Sumariadas por Cargo/Docente"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim SessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim dt As New DataTable
        Dim IDCargo As Integer
        Dim NomeCargo As String

        ' Id and name are read together, so the printed role name matches the id that filters the
        ' query.
        IDCargo = SessionHelper.ReportProfissional.Reporting_IDCargo_Professor_Profissional
        NomeCargo = SessionHelper.ReportProfissional.Reporting_Nome_CargoProfessor_Profissional

        ' An id of 0 is treated as no role selected. The user is warned, and neither the query nor
        ' the report runs.
        If IDCargo = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não seleccionou o cargo", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor

        ' Rows are limited by role, the session's school year, the school, and the curricular-year
        ' and CodigoMISI settings.
        dt = ServicoImpressoes.ImprimirMapa45(IDCargo,
                                     SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro,
                                     ApplicationHelper.Escola.ID,
                                     ApplicationHelper.Config_profissional.AnoCurricular123,
                                     ApplicationHelper.Escola_Profissional.CodigoMISI)

        ' An empty result ends here with a warning and leaves _pdf as any earlier run set it.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
            Exit Sub
        End If

        Using crpt As New P045_Mapa_Anual_Horas_Sumariadas_Cargo_Docente

            crpt.Database.Tables(0).SetDataSource(dt)
            crpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            crpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Text formulas are set as single-quoted literals, and names pass through FazTexto
            ' first.
            crpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(ApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
            crpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.AnoLectivoProfissional.AnoLectivoTexto & "'"
            crpt.DataDefinition.FormulaFields("NomeCargo").Text = "'" & FazTexto(NomeCargo) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P045'"
            crpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(ApplicationHelper.Config_profissional.LicenciadoNosRelatorios) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(ApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' Set unquoted, so the configured value is taken as a formula rather than as text.
            crpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.Config_profissional.MostraLicencaNosRelatorios
            ' The export is turned into bytes once and reused for both _pdf and the chosen
            ' delivery.
            _pdf = crpt.ExportToStream([Shared].DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
            If _send Then MyBase.SendFile(_pdf, "Mapa_Horas_Sumariadas_Cargo.pdf", [Shared].DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Horas_Sumariadas_Cargo", ".pdf", [Shared].DownloadContentType.Pdf))

        End Using
        Me.Cursor = Cursors.Default

    End Sub

End Class
