' Builds the recovery-exam calendar per discipline as one merged PDF, with the heavy work done in
' a background task. Print opens JEscolherDadosP081, and its confirmation calls CheckImpressao
' with the all-disciplines and validate-students choices. CheckImpressao copies session and
' application settings into fields and fills the discipline list, then starts the task. GeraMapa
' reads only those fields and exports one PDF stream per discipline that has rows.
' MostrarPDFGerado runs when the task finishes: it shows an error or a no-data warning, or else
' joins the streams and delivers them according to _send.
Imports System.IO
Imports System.Web
Imports EnsinoBasico.Relatorios
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarProfissionalDAL
Imports InovarServices.EnsinoBasico

Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALProfissional
Imports InovarProfissionalDAL.DALDTOs
Imports InovarProfissionalDAL.DALIDENT
Imports System.Data.SqlClient
Imports i9.Services.Reports
Imports InovarMais.Core.Shared
Imports InovarServices.CrystalReportsExtensions
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class P081
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True downloads the merged file; False publishes it as an ImprimeRelatorio message. It is
    ''' reset to True at the end of MostrarPDFGerado, after the asynchronous result has been
    ''' handled.
    ''' </summary>
    Private _send As Boolean = True
    Public Sub New(ByVal nomeMenu As String)

        Me.NomeOriginalBotao = "P081"
        Me.ButtonToolTip = "Calendário de provas por disciplina"
        Dim ServicoEs As New EscolaService
        Me.ButtonText = ServicoEs.DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub
    ''' <summary>
    ''' Only sets the delivery mode. Restoring it happens in MostrarPDFGerado, because the file is
    ''' produced later by the background task.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so this report asks the caller for none of that
    ''' data.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim resultado As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each _needed As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                resultado(_needed) = False
            Next
            Return resultado
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    ''' <summary>
    ''' Holds the merged PDF from the last successful run, or Nothing before one.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    '-------------------------------------------------------------------
    Private Sub Print()
        Dim JEscolherDadosP081 As New JEscolherDadosP081
        ' The dialog calls CheckImpressao on confirmation, passing the two check-box choices.
        JEscolherDadosP081.PodeImprimir = AddressOf CheckImpressao
        JEscolherDadosP081.ShowDialog()
    End Sub
    '------------------------------------------------------------------
    Private Sub CheckImpressao(ByVal TodasDisciplinas As Boolean, ByVal ValidarAlunos As Boolean)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Snapshots every value GeraMapa needs into fields, so the background task never reads the
        ' session or application helpers itself.
        _LogotiposRelatoriosDataTable = app.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = app.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessao.AnoLectivoProfissional.AnoLectivoTexto
        _AnoLectivoInteiro = sessao.AnoLectivoProfissional.AnoLectivoInteiro
        _LicenciadoNosRelatorios = app.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = app.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = app.Config_profissional.MostraLicencaNosRelatorios
        _IDDaEscola = app.Escola.ID
        _AnoCurricular123 = app.Config_profissional.AnoCurricular123
        _OrdemANQModulos = app.Config_profissional.ConfigOrdemNAturalModulos
        _ValidarAlunosInscritos = ValidarAlunos

        ' Clearing both lists drops IDs and streams left from an earlier run on the same button;
        ' without it, earlier disciplines would be printed again.
        _LIDDisc.Clear()
        _ListaPDF.Clear()

        ' The active period; GeraMapa uses its PK for each query and its name on each page.
        _Epoca = sEpRecup.DaEpocaRecuperacaoActiva(_IDDaEscola, _AnoLectivoInteiro)

        ' All disciplines means every key of the period's calendar dictionary. Otherwise the
        ' single discipline in session.Report.FK_Disciplina is used, where 0 means none was chosen
        ' and the method stops before any task starts.
        If TodasDisciplinas Then
            For Each _pkDisc As Integer In sEpRecup.DaListaDisciplinasCalendarioEpocaRecuperacao(_Epoca.PK_EpocaRecuperacao).Keys
                _LIDDisc.Add(_pkDisc)
            Next
        Else
            If sessao.Report.FK_Disciplina = 0 Then
                MyMsg.W("Não indicou a disciplina que pretende imprimir.", "Impressões")
                Exit Sub
            Else
                _LIDDisc.Add(sessao.Report.FK_Disciplina)
            End If
        End If
        ' GeraMapa runs as the task and MostrarPDFGerado runs after it. GeraMapa must call
        ' SetAsyncTaskAsFinished for that hand-off to occur.
        StartAsyncTask(
            AddressOf GeraMapa,
            AddressOf Me.MostrarPDFGerado, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' Services and snapshot fields live for the life of the button and are shared between
    ''' CheckImpressao, GeraMapa and MostrarPDFGerado.
    ''' </summary>
    Private sEpRecup As New ProvasRecuperacaoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0
    Private _FKEpocaRecuperacao As Integer = 0
    Private _Epoca As DTOEpocasRecuperacao = Nothing
    ''' <summary>
    ''' Discipline IDs to print, filled by CheckImpressao and read in order by GeraMapa.
    ''' </summary>
    Private _LIDDisc As New List(Of Integer)
    ''' <summary>
    ''' One exported stream per discipline that has rows, kept until MostrarPDFGerado merges them.
    ''' </summary>
    Private _ListaPDF As New List(Of Stream)
    Private _AnoCurricular123 As Boolean = False
    Private _ValidarAlunosInscritos As Boolean = False
    Private _OrdemANQModulos As Boolean = True
    ''' <summary>
    ''' Empty means the last run succeeded. The catch in GeraMapa fills it, and MostrarPDFGerado
    ''' checks it first.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    '------------------------------------------------------------------------------
    Private Sub GeraMapa()
        ' Cleared so an error from an earlier run does not block this one.
        _ErroBarraProgresso = ""
        Try

            For K As Integer = 0 To _LIDDisc.Count - 1

                Dim DT As New DataTable
                Dim PDFAux As Stream = Nothing
                ' The student-validation choice from the dialog is passed to the query along with
                ' the curricular-year and module-order settings.
                DT = Me.ServicoImpressoes.ImprimirMapa081(_Epoca.PK_EpocaRecuperacao, _LIDDisc(K), _AnoCurricular123, _ValidarAlunosInscritos, _OrdemANQModulos)
                ' A discipline with no rows adds no stream, so it simply has no pages in the
                ' merged PDF.
                If DT.Rows.Count <> 0 Then
                    Using objReport As New P081_CalendarioProvas_PorDisciplinas_EpocaRecuperacao
                        objReport.Database.Tables(0).SetDataSource(DT)

                        objReport.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                        objReport.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                        objReport.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & FazTexto(_EscolaNomeEscolaImpressao) & "'"
                        objReport.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                        objReport.DataDefinition.FormulaFields.Item("NumEpocaRecuperacao").Text = "'" & _Epoca.Nome_Epoca & "'"

                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P081'"
                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & FazTexto(_LicenciadoNosRelatorios) & "'"
                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & _NomeEmpresaNosRelatorios & "'"
                        objReport.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""

                        ' The exported stream is kept in _ListaPDF after the report itself is
                        ' disposed at End Using.
                        PDFAux = objReport.ExportToStream(ExportFormatType.PortableDocFormat)
                        If PDFAux IsNot Nothing Then
                            _ListaPDF.Add(PDFAux)
                        End If
                    End Using
                End If
            Next
        Catch ex As Exception
            ' Any exception stops the loop. Streams added so far stay in the list, but
            ' MostrarPDFGerado shows only this message while it is set.
            _ErroBarraProgresso = ex.Message.ToString() & vbCrLf & vbCrLf & ex.StackTrace.ToString()
        Finally
            ' Finally marks the task finished even after a failure, so the completion callback
            ' still runs.
            Me.SetAsyncTaskAsFinished()
        End Try
    End Sub
    Private Sub MostrarPDFGerado()
        ' An error takes precedence over both the no-data warning and delivery.
        If Not Trim(_ErroBarraProgresso) = "" Then
            MyMsg.W(_ErroBarraProgresso, "")
        Else
            If _ListaPDF.Count = 0 Then
                MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Else
                ' Joins every collected stream, in discipline order, into one PDF byte array.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                If _send Then Me.SendFile(_pdf, "Calendario_Epoca_Recuperacao.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Calendario_Epoca_Recuperacao", ".pdf", DownloadContentType.Pdf))
            End If
        End If
        ' Restores download mode after each run, including error and no-data runs.
        _send = True
    End Sub
End Class
