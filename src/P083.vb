' Prints the daily exam calendar of the active recovery period as a PDF. Print looks up the active
' period, configures a JEscolherCargo dialog with it and registers ImprimeMapa083 as the callback
' that receives the chosen date. The callback queries the calendar rows for that period and date,
' then fills a Crystal report and its two subreports. It exports the report to PDF and either
' downloads it or publishes it on the bus according to _send. Generation runs synchronously under
' a wait cursor.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarDestaques
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.DALDTOs

Public Class P083
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' ButtonText is resolved from the menu name, and the private Print becomes the click action.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P083"
        ButtonToolTip = "Calendário de provas (diário)"
        ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Sets the delivery flag read by ImprimeMapa083 and restores it to True as soon as Print
    ''' returns.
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
            ' Every ReportDataNeeded value is mapped to False in a new dictionary on each read.
            Dim Dados As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each Item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Dados(Item) = False
            Next
            Return Dados
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Print sets this period and ImprimeMapa083 reads it for the query and the printed period
    ''' name, so the callback relies on Print having run first.
    ''' </summary>
    Private Epoca As DTOEpocasRecuperacao

    Private Sub Print()

        Dim sEpRecup As New InovarProfissionalDAL.DAL.ProvasRecuperacaoService
        Dim Session As SessionHelper = SessionHelper.GetFromSession
        Dim Config As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' The period is chosen by the configured school and the current professional school year.
        Epoca = sEpRecup.DaEpocaRecuperacaoActiva(Config.Escola.ID, Session.AnoLectivoProfissional.AnoLectivoInteiro)

        Dim Imp As New JEscolherCargo
        ' The dialog is given the period, school and year before PopulateForm. The selected date
        ' later comes back as a string to ImprimeMapa083.
        Imp.EscolherDatasEpocaRecuperacao = True
        Imp.IDEpocaRecuperacao = Epoca.PK_EpocaRecuperacao
        Imp.ID_Escola = Config.Escola.ID
        Imp.AnoLectivo = Session.AnoLectivoProfissional.AnoLectivoInteiro

        Imp.PopulateForm()
        Imp.PodeImprimirDataCalendarioEpocaRecuperacao = AddressOf ImprimeMapa083

        Imp.ShowDialog()

    End Sub

    ''' <summary>
    ''' Data is used unchanged both as the query argument and, in quotes, as the printed Data
    ''' formula.
    ''' </summary>
    Private Sub ImprimeMapa083(ByVal Data As String)

        Dim servico As New InovarProfissionalDAL.DAL.ImpressoesService
        Dim Session As SessionHelper = SessionHelper.GetFromSession
        Dim Config As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim dt As New DataTable

        ' The cursor is restored both on the no-data return and after delivery.
        Cursor = Cursors.WaitCursor

        ' The AnoCurricular123 setting is passed through to the query together with the period and
        ' date.
        dt = servico.ImprimirMapa083(Epoca.PK_EpocaRecuperacao, Data, Config.Config_profissional.AnoCurricular123)

        If dt.Rows.Count = 0 Then
            Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Return
        End If

        Dim rd As New P083_CalendarioProvas_Diario_EpocaRecuperacao

        ' Uses the same formula scheme as the Excel enrolment form: FazTexto text in single quotes
        ' and unquoted CStr booleans. The date is inserted without FazTexto.
        Using rd
            rd.Database.Tables(0).SetDataSource(dt)

            rd.Subreports(0).Database.Tables(0).SetDataSource(Config.Escola_Profissional.LogotiposRelatoriosDataTable)
            rd.Subreports(1).Database.Tables(0).SetDataSource(Config.Escola_Profissional.LogotiposRelatoriosDataTable)

            rd.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" + UtilsProfissional.FazTexto(Config.Escola_Profissional.NomeImpressao) + "'"
            rd.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & Session.AnoLectivoProfissional.AnoLectivoTexto & "'"
            rd.DataDefinition.FormulaFields("NumEpocaRecuperacao").Text = "'" & UtilsProfissional.FazTexto(Epoca.Nome_Epoca) & "'"
            rd.DataDefinition.FormulaFields("Data").Text = "'" & Data & "'"

            rd.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P083'"
            rd.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(Config.Config_profissional.LicenciadoNosRelatorios) & "'"
            rd.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(Config.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            rd.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" + CStr(Config.Config_profissional.MostraLicencaNosRelatorios) + ""


            ' ToCrystalFormat turns the PDF download type into the Crystal export format. The
            ' bytes stay in _pdf for the PDF property.
            _pdf = rd.ExportToStream(DownloadContentType.PDF.ToCrystalFormat).ToByteArray
            If _send Then SendFile(_pdf, "Calendario_Epoca_Recuperacao.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Calendario_Epoca_Recuperacao", ".pdf", DownloadContentType.PDF))

        End Using
        Cursor = Cursors.Default
    End Sub

End Class
