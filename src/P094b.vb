' Builds the FCT evaluation sheet with UFCDs for the class held in the session, through a Crystal
' report, and delivers it as a download or as a published message. The constructor wires the
' parameterless Print to the button click. Print sends administrators through a format chooser
' whose callback is GeraMapa, and sends everyone else straight to GeraMapa with PDF. GeraMapa
' fetches the data table, fills the main report and its two subreports, exports, keeps the bytes
' in _pdf for the PDF property and then delivers them, with the _send flag choosing between
' SendFile and Bus.Publish.
Imports Relatorios.Profissional
Imports System.IO
Imports Gizmox.WebGUI.Common.Resources
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions


Public Class P094b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Interface entry point. It sets _send for one run of the click path and then restores True,
    ''' so later button clicks go back to sending the file.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub

#Region "IMPLEMENTAR INTERFACES"

    ''' <summary>
    ''' The long and short report names are the tooltip and button text that the constructor sets.
    ''' </summary>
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
    ''' Every ReportDataNeeded value maps to False except the class, which GeraMapa reads from the
    ''' session. A new dictionary is built on each read.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dictionary As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dictionary(item) = False
            Next
            dictionary(ReportDataNeeded.Turma) = True

            Return dictionary
        End Get
    End Property

    ''' <summary>
    ''' The only teaching level this report offers is modular competence training.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.FormacaoCompetenciasModular}
        End Get
    End Property

    ''' <summary>
    ''' Holds the last exported bytes, whatever the format. It stays Nothing until GeraMapa exports
    ''' once, and it keeps the previous export when a run stops on empty data.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' True delivers through SendFile and False publishes an ImprimeRelatorio message on the bus.
    ''' </summary>
    Private _send As Boolean = True

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    Private ServicoFCT As New InovarProfissionalDAL.DAL.FCTService


#End Region


    ''' <summary>
    ''' The button text comes from EscolaService, given the menu name and the report name; the
    ''' report name is passed twice. The tooltip is a fixed text.
    ''' </summary>
    Public Sub New(ByVal nomeMenu As String, Optional NomeRelatorioAutilizar As String = "P094b")

        NomeOriginalBotao = NomeRelatorioAutilizar
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeRelatorioAutilizar, NomeRelatorioAutilizar)
        ButtonToolTip = "Pauta de avaliação FCT (com UFCD)"

        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub


#Region "CODIGO ESPECIFICO DO RELATORIO"
#Region "Imprimir"

    Private Sub Print()

        ' Administrators pick the output format in a dialog that calls GeraMapa with their choice,
        ' while other users always get PDF.
        If SessionHelper.GetFromSession.User.E_Administrador Then
            Dim Reportadmin As New JEscolherTipoRelatorioProfissional
            Reportadmin.PodeImprimir = AddressOf GeraMapa
            Reportadmin.ShowDialog()
        Else
            GeraMapa(DownloadContentType.PDF)
        End If

    End Sub



    Private Sub GeraMapa(ByVal _Tipo As DownloadContentType)
        Cursor = Cursors.WaitCursor
        Dim sessao As SessionHelper = SessionHelper.GetFromSession
        Dim Application As ApplicationHelper = ApplicationHelper.GetFromApplication
        Dim IDTurma As Integer = sessao.Report.FK_Turma

        ' The class is queried together with the school id and the configured curricular year and
        ' module order settings.
        Dim Dt As DataTable = ServicoFCT.DaPautaAvaliacaoFCT_UFCDs(IDTurma, Application.Escola.ID, Application.Config_profissional.AnoCurricular123, Application.Config_profissional.ConfigOrdemNAturalModulos)
        ' On an empty table the cursor is reset before the warning and nothing is exported, so
        ' _pdf and the PDF property keep their earlier value.
        If Dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
        Using report As New P094b_FCT_Pauta_Avaliacoes
            report.Database.Tables(0).SetDataSource(Dt)

            ' Both subreports get the same logo table. Subreport 0 then receives the school,
            ' course and years fields, and subreport 1 receives the model and licensing fields.
            report.Subreports(0).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)
            report.Subreports(1).Database.Tables(0).SetDataSource(Application.Escola_Profissional.LogotiposRelatoriosDataTable)

            ' Crystal formula text must be a string literal, so each value is wrapped in single
            ' quotes. NomeEscola and NomeCurso pass through FazTexto first, and AnoInicioFim
            ' goes in as returned.
            report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(Application.Escola_Profissional.NomeImpressao) & "'"
            report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

            ' M1 to M12 are read from the first row only, so the table must have those twelve
            ' columns. A DBNull in any of them makes CStr throw before anything is exported.
            Dim Fila As DataRow = Dt.Rows(0)
            For i As Integer = 1 To 12
                report.DataDefinition.FormulaFields("M" & i & "").Text = "'" & CStr(Fila("M" & i & "")) & "'"
            Next

            ' The management body type is quoted as returned, without FazTexto.
            report.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & Application.Escola.TipoOrgaoGestao & "'"

            report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P094b'"
            report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(Application.Config_profissional.LicenciadoNosRelatorios) & "'"
            report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(Application.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' This is a boolean formula, so the value is turned into text without quotes; for
            ' example, True & "" gives True.
            report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = Application.Config_profissional.MostraLicencaNosRelatorios & ""
            ' The stream is exported inside the Using block so it exists before the report is
            ' disposed and kept in PDF. The Select only sends (or, without send, publishes with
            ' ImprimeRelatorio) WORD, PDF and EXCEL, and any other format exports but sends nothing.
            Dim Elretorno As Stream = report.ExportToStream(_Tipo.ToCrystalFormat)
            _pdf = Elretorno.ToByteArray
            Select Case _Tipo
                Case DownloadContentType.WORD : If _send Then SendFile(_pdf, "PautaAvaliacaoFCT.doc", _Tipo) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "PautaAvaliacaoFCT", ".doc", _Tipo))
                Case DownloadContentType.PDF : If _send Then SendFile(_pdf, "PautaAvaliacaoFCT.pdf", _Tipo) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "PautaAvaliacaoFCT", ".pdf", _Tipo))
                Case DownloadContentType.EXCEL : If _send Then SendFile(_pdf, "PautaAvaliacaoFCT.xls", _Tipo) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "PautaAvaliacaoFCT", ".xls", _Tipo))
            End Select
        End Using

        ' Reached only after the Using block ends, and resets the cursor set at the start.
        Me.Cursor = Cursors.Default

    End Sub

#End Region

#End Region



End Class
