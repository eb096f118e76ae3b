' Produces report P043 as a PDF over a date range chosen within the session's school year. A
' click, or Print(send), opens a date-range dialog. The dialog calls ImprimeMapa043 back with the
' dates. That method fetches rows from ImpressoesService, picks one of two Crystal layouts by the
' SumariosPorHoraInicioFim setting, fills the report and its two subreports, and then either sends
' the file for download or publishes it on the bus. _send carries the caller's choice into that
' callback, so it has to be set before the dialog opens.
Imports InovarProfissionalDAL

Imports InovarDal

Imports Gizmox.WebGUI.Forms
Imports InovarDalEnsinoSecundario
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarServices.CrystalReportsExtensions

Public Class P043
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the file through SendFile and False publishes an ImprimeRelatorio message.
    ''' ImprimeMapa043 reads it when the dialog calls back.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Stores the flag and then runs the normal click path. The flag keeps this value afterwards,
    ''' so it also governs later clicks on this button.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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

            ' The map holds one False entry per ReportDataNeeded member, so a lookup for any
            ' member finds a value.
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

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    ''' <summary>
    ''' Sets the fixed code, the label that EscolaService builds for this menu, and the tooltip that
    ''' NomeExtensoRelatorio returns. AddressOf Print binds the parameterless overload, so a click
    ''' uses the current _send.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P043"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P043")
        Me.ButtonToolTip = "Mapa estatístico de faltas por ano letivo"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim s = SessionHelper.GetFromSession().AnoLectivoProfissional
        ' The dialog limits run from 1 September of the session year to 31 August of the next. For
        ' year N the strings are '01-09-N' and '31-08-' & (N + 1), because + binds tighter than &.
        Dim j = New JEscolherIntervaloDatasProfissional With {
            .Data_Minima = Utils.CDateMinha("01-09-" & s.AnoLectivoInteiro),
            .Data_Maxima = Utils.CDateMinha("31-08-" & s.AnoLectivoInteiro + 1),
            .PodeImprimir = AddressOf ImprimeMapa043
        }
        ' The report is built in ImprimeMapa043 when the dialog invokes PodeImprimir.
        j.ShowDialog()

    End Sub

    ''' <summary>
    ''' Callback from the date dialog. It queries rows for DataDe..DataAte, stops with a warning
    ''' when there are none, and otherwise fills and exports the report.
    ''' </summary>
    Private Sub ImprimeMapa043(ByVal DataDe As Date,
                               ByVal DataAte As Date,
                               ByVal ImpWord As Boolean,
                               ByVal MostraDataImpressao As Boolean,
                               ByVal AlunosPorNumeroProcesso As Boolean,
                               ByVal TodasDisciplinasCurso As Boolean)

        Dim dt As New DataTable
        Dim SessionHelper As SessionHelper = SessionHelper.GetFromSession()
        Dim ApplicationHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Read once because it drives both the service query and the choice of layout below.
        Dim SumariosPorHoraInicioFim = ApplicationHelper.Config_profissional.SumariosPorHoraInicioFim

        Me.Cursor = Cursors.WaitCursor

        dt = ServicoImpressoes.ImprimirMapa043(SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro,
                                               ApplicationHelper.Escola.ID,
                                               DataDe,
                                               DataAte,
                                               ApplicationHelper.Config_profissional.AnoCurricular123,
                                               SumariosPorHoraInicioFim,
                                               ApplicationHelper.Escola_Profissional.CodigoMISI)

        ' With no rows no report is created. The cursor is restored here because this exit skips
        ' the reset at the end.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        Dim crpt As ReportDocument = Nothing
        ' False selects P043_Mapa_Estatistico_Faltas_Ano_Lectivo and True the SemTempo layout.
        ' Both are then filled through the same indices, so each needs a first table and at least
        ' two subreports.
        If SumariosPorHoraInicioFim = False Then
            crpt = New P043_Mapa_Estatistico_Faltas_Ano_Lectivo
        Else
            crpt = New P043_MapaEstatisticoFaltasAnoLectivoSemTempo()
        End If

        Using crpt

            crpt.Database.Tables(0).SetDataSource(dt)
            crpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            crpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.Escola_Profissional.LogotiposRelatoriosDataTable)
            ' Text formulas are written as Crystal literals in single quotes, and names pass
            ' through FazTexto before quoting.
            crpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & FazTexto(ApplicationHelper.Escola_Profissional.NomeImpressao) & "'"
            crpt.DataDefinition.FormulaFields("DataDeXaY").Text = "'De " & DataDe.ToShortDateString() & " Até " & DataAte.ToShortDateString() & "'"
            ' Inserted unquoted as a numeric formula. Commas become dots, so a value such as 1,5
            ' becomes 1.5, which formula syntax accepts.
            crpt.DataDefinition.FormulaFields("FormulaTemposHora").Text = Replace(ApplicationHelper.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(SessionHelper.AnoLectivoProfissional.AnoLectivoInteiro), ",", ".")

            crpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P043'"
            crpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & FazTexto(ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & FazTexto(ApplicationHelper.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            crpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = ApplicationHelper.Config_profissional.MostraLicencaNosRelatorios
            ' The download path hands over the export stream as it is. The publish path first
            ' converts it to a byte array for the message.
            If _send Then
                MyBase.SendFile(crpt.ExportToStream([Shared].DownloadContentType.Pdf.ToCrystalFormat), "Mapa_Estatistico_Faltas_Ano_Lectivo.pdf", [Shared].DownloadContentType.Pdf)
            Else
                Bus.Publish(New Msg.ImprimeRelatorio(MyBase.SessionId, crpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat).ToByteArray(8192), "Mapa_Estatistico_Faltas_Ano_Lectivo", ".pdf", [Shared].DownloadContentType.Pdf))
            End If
        End Using
        Me.Cursor = Cursors.Default


    End Sub


End Class
