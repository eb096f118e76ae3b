' Builds the trainer attendance control report for the class chosen in the session, in PDF, Excel
' or Word. Print checks that a class is chosen, copies the session and configuration values it
' needs into fields and opens a format dialog whose callback is GeraMapa. GeraMapa records the
' format and starts an async task. In that task, GeraImpressao queries the data, then fills and
' exports the Crystal report into _ListaPDF or stores the error text. MostraResultado then shows
' the error or a no-data message, or delivers the file. The fields are the only hand-off between
' these steps, so Print must fill them before GeraMapa runs.
Imports System.Data.SqlClient
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL

Imports CrystalDecisions.CrystalReports.Engine

Imports InovarMais.Core.Web
Imports Gizmox.WebGUI.Forms

Imports InovarMais.Core.Shared
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarServices.Querystring

Imports System.IO

Public Class P102
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True downloads the result, False publishes it on the bus; MostraResultado sets it back to
    ''' True after delivering.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    ''' <summary>
    ''' Format chosen in the dialog; it drives the export format, the RelatorioExcel formula and the
    ''' file name and extension.
    ''' </summary>
    Private _TipoImpr As DownloadContentType

    ''' <summary>
    ''' Values from here to _SumariosPorHoraInicioFim are copied from the session and application by
    ''' Print, so the background work reads only these fields.
    ''' </summary>
    Private _IDEscola As Integer = 0
    Private _IDTurma As Integer = 0
    Private _AnoLetivo As Integer = 0
    Private _ValorFormulaMinutos As Double = 0
    Private _LogotiposRelatorios As New DataTable
    Private _NomeEscolaImpressao As String = ""
    Private _AnoLetivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Exported streams from GeraImpressao; MostraResultado delivers only the first entry.
    ''' </summary>
    Private _ListaPDF As New List(Of Stream)
    ''' <summary>
    ''' Error text from the background work; non-blank means it failed, and MostraResultado shows it
    ''' instead of a file.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private _AnoCurricular123 As Boolean = False
    Private _SumariosPorHoraInicioFim As Boolean = False

    Public Sub New(ByVal nomeMenu As String)

        NomeOriginalBotao = "P102"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P102")
        ButtonToolTip = "Controlo de frequência (formadores) por período"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        ' _send is not restored here, because Print only opens the dialog and the file is
        ' delivered later by MostraResultado, which resets the flag.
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
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each i As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                dict(i) = False
            Next

            Return dict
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

    Private Sub Print()


        Dim sessao = SessionHelper.GetFromSession()
        Dim aplicacao = ApplicationHelper.GetFromApplication()

        ' Without a class, nothing is cached and no dialog opens.
        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a turma", "Impressões")
            Exit Sub
        End If

        Dim EscolaHelper = aplicacao.Escola
        Dim AnoLetivoProfissional = sessao.AnoLectivoProfissional

        _IDEscola = EscolaHelper.ID
        _IDTurma = sessao.Report.FK_Turma
        _AnoLetivo = AnoLetivoProfissional.AnoLectivoInteiro
        _ValorFormulaMinutos = UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo
        _LogotiposRelatorios = aplicacao.Escola_Profissional().LogotiposRelatoriosDataTable
        _NomeEscolaImpressao = aplicacao.Escola_Profissional().NomeImpressao
        _AnoLetivoTexto = AnoLetivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = aplicacao.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = aplicacao.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = aplicacao.Config_profissional.MostraLicencaNosRelatorios
        ' A new list each run, so a stream from an earlier print is not delivered again.
        _ListaPDF = New List(Of Stream)
        _AnoCurricular123 = aplicacao.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = aplicacao.Config_profissional.SumariosPorHoraInicioFim

        Dim fp = New JEscolherTipoRelatorioProfissional
        ' The dialog calls GeraMapa with the chosen content type.
        fp.PodeImprimir = AddressOf GeraMapa
        fp.ShowDialog()

    End Sub
    Private Sub GeraMapa(ByVal Tipo As InovarMais.Core.Shared.DownloadContentType)
        _TipoImpr = Tipo

        ' Cleared before each run so an earlier failure does not block a later result.
        _ErroBarraProgresso = ""

        ' GeraImpressao is the task body and MostraResultado the follow-up that handles its
        ' outcome.
        StartAsyncTask(AddressOf GeraImpressao, AddressOf MostraResultado, 300, "", Nothing)

    End Sub
    Private Sub GeraImpressao()

        Try

            Dim Tabela As New DataTable
            Dim Relatorio As Stream = Nothing
            ' Query for the class and school year; the minutes formula value and the time-layout
            ' flag come from the fields cached by Print.
            Tabela = ServicoImpressoes.ImprimirMapa102(_IDEscola, _IDTurma, _AnoLetivo, _ValorFormulaMinutos, _SumariosPorHoraInicioFim)


            Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing

            ' The configuration flag selects between the two report layouts, both filled the same
            ' way below.
            If _SumariosPorHoraInicioFim = False Then
                rpt = New P102_Controlo_TempoHoras_Formadores()
            Else
                rpt = New P102_ControloHorasFormadoresSemTempo()
            End If

            ' Disposed at End Using; the stream is exported before that point.
            Using rpt

                rpt.Database.Tables(0).SetDataSource(Tabela)
                rpt.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatorios)
                rpt.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatorios)


                rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_NomeEscolaImpressao) & "'"

                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(_IDTurma) & "'"

                rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(_IDTurma, _AnoCurricular123)) & "'"
                rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLetivoTexto & "'"
                ' Unquoted True when exporting to Excel, else False, e.g. a PDF run gives the
                ' formula text False.
                rpt.DataDefinition.FormulaFields("RelatorioExcel").Text = CStr((_TipoImpr = DownloadContentType.Excel) & "")

                'MODELO
                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P102'"
                rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = CStr(_MostraLicencaNosRelatorios & "")


                Select Case _TipoImpr
                    Case DownloadContentType.Excel
                        Relatorio = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel)
                    Case DownloadContentType.PDF
                        Relatorio = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                    ' Any type other than Excel or PDF exports to Word, matching the .doc branch
                    ' in MostraResultado.
                    Case Else
                        Relatorio = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                End Select
            End Using
            If Relatorio IsNot Nothing Then
                _ListaPDF.Add(Relatorio)
            End If

        Catch ex As Exception
            ' Message and stack trace are kept with blank lines between them for display after the
            ' task ends; no stream is added.
            _ErroBarraProgresso = ex.Message.ToString & vbNewLine & vbNewLine & ex.StackTrace.ToString
        Finally
            ' Signalled in Finally so completion is reported on both success and failure.
            SetAsyncTaskAsFinished()
        End Try
    End Sub
    Private Sub MostraResultado()


        ' An error takes precedence over both the no-data check and delivery.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If


        ' An empty list here means no stream was exported.
        If _ListaPDF.Count = 0 Then
            MyMsg.Print("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        ' Only the first stream is read into _pdf, which the PDF property then returns.
        _pdf = _ListaPDF(0).ToByteArray
        ' Each format has its own file extension and content type, e.g. Excel gives
        ' FrequenciaFormadoresPeriodo.xls.
        Select Case _TipoImpr
            Case DownloadContentType.Excel
                If _send Then SendFile(_pdf, "FrequenciaFormadoresPeriodo.xls", DownloadContentType.Excel) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "FrequenciaFormadoresPeriodo", ".xls", DownloadContentType.Excel))
            Case DownloadContentType.PDF
                If _send Then SendFile(_pdf, "FrequenciaFormadoresPeriodo.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "FrequenciaFormadoresPeriodo", ".pdf", DownloadContentType.PDF))
            Case Else
                If _send Then SendFile(_pdf, "FrequenciaFormadoresPeriodo.doc", DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "FrequenciaFormadoresPeriodo", ".doc", DownloadContentType.Word))
        End Select
        ' Restores the download default once a file has been delivered.
        _send = True

        Me.Cursor = Cursors.Default
    End Sub


End Class
