' Builds the final grade sheet of one or all disciplines for the session's class as a single PDF,
' for the professional teaching level. Print copies school, session and configuration values into
' fields, then opens a selection dialog whose callback, ConfiguraImpressao, fills the discipline
' list and starts an async task. ImprimirMapa runs as that task: it fetches one DataTable per
' discipline and renders each through GeraPDF into a stream. MostrarPDFGerado runs afterwards; it
' reports a captured error, or merges the streams and either sends or publishes the result.
Imports InovarMais.Core.Web.Relatorios.Profissional
Imports EnsinoBasico.Relatorios.Alunos
Imports InovarServices.EnsinoBasico
Imports InovarMais.Reporting
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared
Imports Relatorios.Profissional.EnsinoBasico
Imports InovarProfissionalDAL.DAL

Public Class P111
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the merged PDF as a download; False publishes it on the bus instead.
    ''' MostrarPDFGerado sets it back to True after each output.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private sImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private sTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private sCurso As New CursoService
    ''' <summary>
    ''' Recreated in Print, filled by ConfiguraImpressao and read by ImprimirMapa, so the call order
    ''' must stay Print, dialog callback, async task.
    ''' </summary>
    Private _LDisciplinas As New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
    Private _FKTurma As Integer = 0
    Private _IDDaEscola As Integer = 0
    Private _AnoLectivoInteiro As Integer = 0
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    ''' <summary>
    ''' Written by the background task and read by MostrarPDFGerado; an empty or blank value means
    ''' the run succeeded.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""
    Private _ListaPDF As New List(Of IO.Stream)
    ''' <summary>
    ''' Overwritten in Print when the school's NIF is in the business-context list.
    ''' </summary>
    Private _TituloDT As String = "O(a) Diretor(a) de Turma"
    Private _AnoCurricular123 As Boolean = False

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P111"
        Me.ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P111")
        Me.ButtonToolTip = "Pauta final da disciplina"

        ' A button click goes to the parameterless Print, which leaves _send at its current value.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Interface entry point: the flag is set before the shared flow runs, so it decides how
    ''' MostrarPDFGerado delivers the PDF.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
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
    ''' Every ReportingDataNeeded value is mapped to False, so the caller is told this report needs
    ''' none of them.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dictFlags As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each dataNeeded As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dictFlags(dataNeeded) = False
            Next
            Return dictFlags
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional}
        End Get
    End Property
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim escolaProfissional = ApplicationHelper.GetFromApplication().Escola_Profissional
        Dim sessionAnoLectivo = SessionHelper.GetFromSession().AnoLectivoProfissional

        ' The list and the streams are rebuilt on each run, so disciplines and PDFs from an
        ' earlier run are not printed again.
        _LDisciplinas = New List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma)
        _FKTurma = SessionHelper.GetFromSession().Report.FK_Turma
        _ListaPDF = New List(Of IO.Stream)

        ' The background task reads only these fields, so every session and application value it
        ' needs is copied here before the task starts.
        _IDDaEscola = ApplicationHelper.GetFromApplication().Escola.ID
        _AnoLectivoInteiro = sessionAnoLectivo.AnoLectivoInteiro
        _LogotiposRelatoriosDataTable = ApplicationHelper.GetFromApplication().Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = escolaProfissional.NomeImpressao
        _EscolaNomeCargoOrgaoGestao = escolaProfissional.EscolaNomeCargoOrgaoGestao
        _AnoLectivoTexto = SessionHelper.GetFromSession().AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ApplicationHelper.GetFromApplication().Config_profissional.MostraLicencaNosRelatorios
        _NumPautaTurmaProcesso = ApplicationHelper.GetFromApplication().Config_profissional.NumPautaTurmaProcesso
        _OrdemPautaAlfabetica = ApplicationHelper.GetFromApplication().Config_profissional.ConfigOrdemNAturalModulos
        _AnoCurricular123 = ApplicationHelper.GetFromApplication().Config_profissional.AnoCurricular123

        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(escolaProfissional.NIF) Then
            _TituloDT = "O(a) Orientador(a) Educativo(a)"
        End If

        Dim SF As New JEscolherAluno_Todos_SeleccionadoProfissional
        SF.PopulateForm("Disciplina Selecionada", "Todas as Disciplinas", False, False, False)
        SF.PodeImprimir = AddressOf ConfiguraImpressao
        SF.ShowDialog()
    End Sub
    Private Sub ConfiguraImpressao(Todos As Boolean, ImpWord As Boolean, ImpExcel As Boolean, AssinaturaServicosAdministracaoEscolar As Boolean, nomeReduzido As Boolean)
        ' With a single discipline, the one held by ReportingHelper is used. If it is Nothing, the
        ' list stays empty and the warning below is shown.
        If Not Todos Then
            If ReportingHelper.Reporting_DtoDisciplina_MenuTurmasCurriculos IsNot Nothing Then
                _LDisciplinas.Add(ReportingHelper.Reporting_DtoDisciplina_MenuTurmasCurriculos)
            End If
        Else
            For Each item In sTurma.DaListaDisciplinasTurma(_FKTurma, 0, False)
                ' The discipline with key 323 is left out of the "all disciplines" run.
                If item.Pk_Disciplina <> 323 Then
                    _LDisciplinas.Add(item)
                End If
            Next
        End If

        ' Stops before the async task starts, so no empty report is produced.
        If _LDisciplinas.Count = 0 Then
            MyMsg.W("Não indicou a disciplina.", "Impressões")
            Exit Sub
        End If

        'Mostra a barra de progresso
        StartAsyncTask(AddressOf ImprimirMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    Private Sub ImprimirMapa()
        ' Cleared first, so an error from an earlier run cannot block this one.
        _ErroBarraProgresso = ""

        Try
            ' Course name, class name and course years are fetched once and shared by every
            ' discipline's report.
            Dim NomeCurso = sCurso.DaNomeCursoPelaTurma(_FKTurma)

            Dim NomeTurma = sTurma.DaNomeDaTurma(_FKTurma, _AnoCurricular123)
            Dim InicioFimCurso = sTurma.DaAnoInicioFimCurso(_FKTurma)

            For Each Disciplina In _LDisciplinas
                Dim DT = sImpressoes.ImprimirMapa111(_FKTurma, Disciplina.Pk_Disciplina, Disciplina.ID_ComponenteFormacao, _NumPautaTurmaProcesso, _OrdemPautaAlfabetica)
                Dim byteStream As IO.Stream = GeraPDF(DT, NomeTurma, NomeCurso, InicioFimCurso, Disciplina.NomeExtenso)

                ' A Nothing stream is skipped, so disciplines that yield nothing do not add pages
                ' to the merge.
                If byteStream IsNot Nothing Then
                    _ListaPDF.Add(byteStream)
                End If
            Next

        Catch Exp As Exception
            ' An exception ends the loop. Streams added before it stay in the list, but
            ' MostrarPDFGerado shows the error and does not merge them.
            _ErroBarraProgresso = Exp.Message.ToString & vbNewLine & vbNewLine & Exp.StackTrace.ToString
            Exit Sub
        Finally
            ' Runs whether or not an error occurred, so the completion step always follows.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Fills one report instance: the main table gets DT, and both subreports get the logo table.
    ''' Text values are wrapped in single quotes so each formula holds a string literal, and most
    ''' pass through FazTexto first.
    ''' </summary>
    Private Function GeraPDF(DT As DataTable, NomeTurma As String, NomeCurso As String, InicioFimCurso As String, Disciplina As String) As IO.Stream
        Dim byteStream As IO.Stream = Nothing

        Using rpt As New P111_Pauta_Final_Disciplina
            rpt.Database.Tables(0).SetDataSource(DT)
            rpt.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            rpt.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & InicioFimCurso & "'"
            rpt.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
            rpt.DataDefinition.FormulaFields("Disciplina").Text = "'" & UtilsProfissional.FazTexto(Disciplina) & "'"
            rpt.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
            rpt.DataDefinition.FormulaFields("CargoDireccao").Text = "'" & _EscolaNomeCargoOrgaoGestao & "'"
            rpt.DataDefinition.FormulaFields("TituloDT").Text = "'" & _TituloDT & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P111'"
            rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"
            rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
            ' Unquoted, unlike the others: a True flag concatenated with an empty string gives the
            ' formula text True, not 'True'.
            rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios & ""
            ' Exported inside the Using block, while the report is still open; the stream is
            ' returned after the report is disposed.
            byteStream = rpt.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
        End Using

        Return byteStream
    End Function
    Private Sub MostrarPDFGerado()
        ' A captured error takes precedence: it is printed and nothing is merged or sent.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        ' No stream means every discipline produced nothing, so the user is warned instead.
        If _ListaPDF.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem dados para imprimir.", "Impressões")
            Exit Sub
        End If

        ' All per-discipline PDFs are merged into one, kept in _pdf and exposed through the PDF
        ' property.
        _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
        ' Download when _send is True; otherwise the PDF is published on the bus as a print
        ' message for this session.
        If _send Then SendFile(_pdf, "Pauta_Final_Disciplina.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Pauta_Final_Disciplina", ".pdf", DownloadContentType.Pdf))
        ' Set back so the next click-driven run downloads again by default.
        _send = True
        Me.Cursor = Cursors.Default
    End Sub

End Class
