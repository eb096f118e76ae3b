' Builds a one-day report of timetable summaries not yet written for the class selected in the
' session. Print checks that a class is selected, then opens a date dialog whose NovaData callback
' is ImprimeMapa091. ImprimeMapa091 queries missing summaries using that date as both start and
' end, and fills a Crystal report and its header and footer subreports. It then exports the report
' to _pdf and, according to _send, either downloads it or publishes it on the bus.
Imports System.Windows.Forms

Imports Gizmox.WebGUI.Forms
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDestaques
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports SubSonic
Imports TaskBarEx

Public Class P091
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True downloads the PDF through SendFile; False publishes it on the bus.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Interface entry point: sets the delivery mode for the dialog flow, then restores _send to
    ''' True once Print returns.
    ''' </summary>
    Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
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
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is marked False.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next
            Return res
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ESO__3o__CICLO}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Class captured in Print and read by ImprimeMapa091; 0 means none is selected.
    ''' </summary>
    Private _IDTurma As Integer = 0

    Public Sub New(ByVal nomeMenu As String)
        Me.NomeOriginalBotao = "P091"
        Me.ButtonToolTip = "Relação de sumários não elaborados (dia)"
        ' The displayed text comes from EscolaService using the menu name and the code P091.
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, NomeOriginalBotao)
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        Dim mySession As SessionHelper = SessionHelper.GetFromSession()

        _IDTurma = mySession.Report.FK_Turma
        ' Without a selected class the user gets a warning and no dialog opens.
        If _IDTurma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Dim Form = New JInsereData_Profissional
        ' The date field is prefilled with today's date as a short date string.
        Form.PopulateForm("Data", Date.Now.ToShortDateString, True)
        ' The dialog hands back the entered date as text, which drives the whole report.
        Form.NovaData = AddressOf ImprimeMapa091
        Form.ShowDialog()
    End Sub


    ''' <summary>
    ''' Services and the session and application helpers are obtained on each call, so settings are
    ''' read when the date is confirmed.
    ''' </summary>
    Private Sub ImprimeMapa091(ByVal Data As String)

        Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
        Dim ServicoCurso As New CursoService
        Dim ServicoHorario As New InovarProfissionalDAL.DAL.HorariosService

        Dim mySession As SessionHelper = SessionHelper.GetFromSession()
        Dim myApp As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' The text is converted once with Utils.CDateMinha and passed as both start and end, so
        ' the query covers a single day; 0 is passed in the professor position.
        Dim _Data As Date = Utils.CDateMinha(Data)
        Dim dt As DataTable = ServicoHorario.DaSumariosFaltamPeloHorario(myApp.Escola.ID, mySession.AnoLectivoProfissional.AnoLectivoInteiro, _IDTurma, 0, _Data, _Data, True, myApp.Config_profissional.SumariosPorHoraInicioFim)
        ' With no rows the cursor is restored before warning, since the method exits before the
        ' final reset.
        If dt.Rows.Count = 0 Then
            Cursor = Gizmox.WebGUI.Forms.Cursors.Default
            MyMsg.W("Não existem dados para imprimir", "Impressões")
            Exit Sub
        End If
        Dim nome = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)

        Using Relatorio As New P091_Relacao_Horarios_NaoElaborados_EntreDatas
            Relatorio.Database.Tables(0).SetDataSource(dt)
            Relatorio.Subreports(0).Database.Tables(0).SetDataSource(myApp.Escola_Profissional.LogotiposRelatoriosDataTable)
            Relatorio.Subreports(1).Database.Tables(0).SetDataSource(myApp.Escola_Profissional.LogotiposRelatoriosDataTable)

            'Cabeçalho
            Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(myApp.Escola_Profissional.NomeImpressao) & "'"
            Relatorio.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nome) & "'"
            Relatorio.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(_IDTurma) & "'"
            ' The date text goes into DataDeXaY exactly as returned by the dialog, not
            ' reformatted.
            Relatorio.DataDefinition.FormulaFields("DataDeXaY").Text = "'" & Data & "'"
            Relatorio.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(ServicoTurma.DaNomeDaTurma(_IDTurma, myApp.Config_profissional.AnoCurricular123)) & "'"

            'Rodapé
            Relatorio.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P091'"
            Relatorio.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(myApp.Config_profissional.LicenciadoNosRelatorios) & "'"
            Relatorio.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(myApp.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' The Boolean becomes the bare text True or False, a Boolean formula rather than a
            ' quoted string.
            Relatorio.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & myApp.Config_profissional.MostraLicencaNosRelatorios & ""

            ' ToCrystalFormat maps the download type to a Crystal export format, and ToByteArray
            ' turns the exported stream into the bytes kept in _pdf.
            _pdf = Relatorio.ExportToStream(DownloadContentType.PDF.ToCrystalFormat).ToByteArray
            ' The same file name is used for both download and bus publication.
            If _send Then SendFile(_pdf, "RelacaoSumariosNaoElaborados.pdf", DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "RelacaoSumariosNaoElaborados", ".pdf", DownloadContentType.PDF))
        End Using

        Cursor = Gizmox.WebGUI.Forms.Cursors.Default


    End Sub
End Class
