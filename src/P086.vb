' Produces the list of class directors for the school and the current professional academic year.
' Print(send) sets the send flag, runs the parameterless Print, then resets the flag to True. A
' button click runs the parameterless Print directly, so a click always sends the file. That
' method fetches the rows from ImpressoesService and stops with a warning when none come back.
' Otherwise it fills the report and both subreports and exports a PDF that is either sent or
' published.
Imports InovarProfissionalDAL.DAL
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports InovarServices.EnsinoBasico


Public Class P086
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

#Region "Declaraions"
    ''' <summary>
    ''' Read only by the parameterless Print; it is True except while a Print(send) call with False
    ''' is running.
    ''' </summary>
    Dim _send As Boolean = True
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
#End Region

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P086"
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P086")
        Me.ButtonToolTip = "Relação de diretores de turma"
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' Resetting to True afterwards means a later button click sends the file even if this call
    ''' passed False.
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

    ''' <summary>
    ''' Every entry is False, since the data comes only from the school and the session year, not
    ''' from a selected class.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each check As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(check) = False
            Next
            Return result
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {
                NivelEnsino.Ensino_Profissional
            }
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Me.Cursor = Cursors.WaitCursor
        ' The school and academic year come from application and session state, so no class
        ' selection is needed.
        Dim APP_ESC = ApplicationHelper.GetFromApplication.Escola
        Dim SESS_ANO_LECT = SessionHelper.GetFromSession.AnoLectivoProfissional
        Dim DT As DataTable = ServicoImpressoes.ImprimirMapa086(APP_ESC.ID, SESS_ANO_LECT.AnoLectivoInteiro, ApplicationHelper.GetFromApplication.Config_profissional.AnoCurricular123)
        ' The cursor is restored before the early exit, because the reset at the end is skipped.
        If DT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If
        ' Subreport 0 takes the logos and the school name; subreport 1 takes the logos with the
        ' model and licensing fields.
        Using Rpt As New P086_RelacaoDeDirectoresDeTurma
            Rpt.Database.Tables(0).SetDataSource(DT)
            Rpt.Subreports(0).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rpt.Subreports(1).Database.Tables(0).SetDataSource(ApplicationHelper.GetFromApplication.Escola_Profissional.LogotiposRelatoriosDataTable)
            Rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Escola_Profissional.NomeImpressao) & "'"
            Rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoTexto & "'"

            Rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P086'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
            Rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.NomeEmpresaNosRelatorios) & "'"
            ' When CStr yields Nothing, the formula falls back to an empty string.
            Rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = If(CStr(ApplicationHelper.GetFromApplication.Config_profissional.MostraLicencaNosRelatorios), "")
            ' The export is kept in PDF and sent to the browser as Relacao_DT.pdf when the send
            ' flag is set, otherwise published with ImprimeRelatorio.
            _pdf = Rpt.ExportToStream(InovarServices.CrystalReportsExtensions.CrystalReportsExtensions.ToCrystalFormat(DownloadContentType.Pdf)).ToByteArray
            If _send Then Me.SendFile(_pdf, "Relacao_DT.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Relacao_DT", ".pdf", DownloadContentType.Pdf))
        End Using
        ' Reached only after an export; the empty-data path restores the cursor itself.
        Me.Cursor = Cursors.Default
    End Sub
End Class
