' Builds a PDF listing the summaries not yet written for a date the user picks, then either
' downloads it or publishes it on a message bus. Print opens a date dialog whose callback,
' ImprimeMapa, copies school, year and configuration values into fields and starts GeraMapa as an
' async task with Results as its completion step. GeraMapa queries the schedule service, fills the
' Crystal report and exports it, recording only an error text, an empty-data flag or the exported
' stream. Results reads those fields to show a message or deliver the bytes. The delivery choice
' comes from _send.
Imports System.IO
Imports CrystalDecisions.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Relatorios.Profissional.DL54
Imports InovarMais.Reporting
Imports InovarMais.Reporting.Shared
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

Public Class P107
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Defaults to True, so a button click downloads the file. Print(send) changes it, and Results
    ''' resets it only after a delivery. An error or empty result leaves the chosen value in place.
    ''' </summary>
    Private _send As Boolean = True
    Private ServicoHorario As New InovarProfissionalDAL.DAL.HorariosService

    ''' <summary>
    ''' False sends the finished PDF to the bus instead of the browser. The rest of the flow is the
    ''' same as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P107"
        Me.ButtonToolTip = "Relação de sumários não elaborados (todas as turmas)"
        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        ' Clicks call the parameterless Print, so they use whatever _send currently holds.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
#Region "Propriedades necessárias"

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
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)()

            ' Every value of ReportDataNeeded maps to False. This report loads its own rows in
            ' GeraMapa.
            For Each nd As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                result(nd) = False
            Next

            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property


    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
#End Region

    Private Sub Print()

        Dim FormulariosAuxiliaresProfissional_ As New JInsereData_Profissional

        ' Prefills today's date as a short-date string. The dialog passes the date string the user
        ' confirms to ImprimeMapa through NovaData.
        FormulariosAuxiliaresProfissional_.PopulateForm("Data", Date.Now.ToShortDateString, True)
        FormulariosAuxiliaresProfissional_.NovaData = AddressOf ImprimeMapa

        FormulariosAuxiliaresProfissional_.ShowDialog()

    End Sub

    Private Sub ImprimeMapa(ByVal Data As String)
        'Inicializa dados
        Dim SessionVars As SessionHelper = SessionHelper.GetFromSession
        Dim AppVars As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' Everything GeraMapa needs is copied into fields here, because the background task reads
        ' only these fields.
        _Data = Data

        _IDDaEscola = AppVars.Escola.ID

        _AnoLectivoInteiro = SessionVars.AnoLectivoProfissional.AnoLectivoInteiro

        _LogotiposRelatoriosDataTable = AppVars.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = AppVars.Escola_Profissional.NomeImpressao

        _LicenciadoNosRelatorios = AppVars.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AppVars.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AppVars.Config_profissional.MostraLicencaNosRelatorios

        ' These are cleared for each run so a previous run's empty flag or stream cannot reach
        ' Results.
        _NaoTemDados = False
        _Relatorio = Nothing

        _AnoCurricular123 = AppVars.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = AppVars.Config_profissional.SumariosPorHoraInicioFim

        'Corre Backround
        AbreProgresso()

    End Sub

#Region "Relatório Data"

    Private _Data As String = ""
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0

    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean
    Private _NaoTemDados As Boolean
    Private _Relatorio As Stream = Nothing

#End Region

    Private _AnoCurricular123 As Boolean = False
    Private _ErroBarraProgresso As String = ""

    Private Sub AbreProgresso()

        Me.Cursor = Cursors.WaitCursor

        ' GeraMapa does the work and Results runs when the task is marked finished.
        Me.StartAsyncTask(AddressOf GeraMapa, AddressOf Results, 300, "", Nothing)

        Me.Cursor = Cursors.Default
    End Sub
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private Sub GeraMapa()
        Dim _HorariosService As New InovarProfissionalDAL.DAL.HorariosService
        Dim CursoStr As String = ""
        Dim AnoInicioFimStr As String = ""
        ' Cleared first so Results reacts only to this run's exception.
        _ErroBarraProgresso = ""

        Try

            Me.Cursor = Cursors.WaitCursor

            Dim _R As DataTable =
                _HorariosService.DaSumariosFaltamNoDia(_IDDaEscola, _AnoLectivoInteiro, _Data, _AnoCurricular123, True, _SumariosPorHoraInicioFim)

            ' With no rows, the flag is set and the method exits. Finally still calls
            ' SetAsyncTaskAsFinished, so Results runs and shows the warning.
            If _R.Rows.Count = 0 Then

                'Salta para a prg de resultados
                _NaoTemDados = True

                Me.Cursor = Cursors.Default

                Exit Sub

            End If

            ' Using disposes the report document once the export is done. Only the exported stream
            ' is kept, in _Relatorio.
            Using _Reports As New P107_Relacao_Sumarios_NaoElaborados_DoDia

                'Popula dados
                _Reports.Database.Tables(0).SetDataSource(_R)

                _Reports.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                _Reports.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                ' Each value is wrapped in single quotes so Crystal reads it as a string literal;
                ' for example, a school name N becomes 'N'. CursoStr and AnoInicioFimStr are still
                ' empty here, so those two formulas get ''.
                _Reports.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                _Reports.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & CursoStr & "'"
                _Reports.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFimStr & "'"


                _Reports.DataDefinition.FormulaFields("Data").Text = "'" & Me._Data & "'"

                _Reports.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P107'"
                _Reports.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
                _Reports.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                ' Concatenating a Boolean with "" yields True or False without quotes, so this
                ' formula receives a Boolean literal, not a string.
                _Reports.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""

                _Relatorio = _Reports.ExportToStream(ExportFormatType.PortableDocFormat)


            End Using

            Me.Cursor = Cursors.Default

        Catch _excp As Exception
            ' Message and stack trace are kept together for Results to display in full.
            _ErroBarraProgresso = _excp.Message.ToString & vbNewLine & vbNewLine & _excp.StackTrace.ToString
        Finally
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub

    Private Sub Results()

        ' The error check comes before the empty-data check, so an exception wins. _Relatorio is
        ' read only when neither case applies.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        If _NaoTemDados Then
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        ' The bytes are stored in _pdf, which the PDF property also returns to callers.
        _pdf = _Relatorio.ToByteArray
        ' A download uses a fixed file name. The bus message carries the session id, the bytes, a
        ' base name and the extension separately.
        If _send Then Me.SendFile(_pdf, "RelacaoSumariosNaoElaborados.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "RelacaoSumariosNaoElaborados", ".pdf", DownloadContentType.Pdf))
        _send = True

    End Sub

End Class
