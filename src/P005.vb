Imports node = InovarDestaques.Node
Imports Enumerations = InovarMais.Core.Shared.Enumerations
Imports XmlDocument = InovarDestaques.XmlDocument
Imports myMessageBox = InovarMais.Core.Web.Form.MessageBox

Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Web.Extensions.UI
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Telerik.Reporting
Imports InovarProfissionalDAL.DAL
Imports InovarProfissionalDAL.DALDTOs
Imports Reportings = InovarMais.Core.Shared.Enumerations.Reportings
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions

Public Class P005
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True makes a finished report download to the browser; False publishes it on the Bus as a
    ''' Msg.ImprimeRelatorio instead. Print(send) sets it only for one print.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last PDF produced, whether it was a merged batch or a single subject.
    ''' The PDF property exposes it.
    ''' </summary>
    Private _pdf As Byte()
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New CursoService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    Public Sub New(nomeMenu As String)
        NomeOriginalBotao = "P005"

        ButtonText = (New EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P005")

        ButtonToolTip = "Relação de Horas por Disciplina/Módulos"

        SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' The flag is set back to True once Print() returns, so later clicks that go through the
    ''' parameterless path download again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub



    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every member of ReportDataNeeded is mapped to False. The button declares none of that data
    ''' as required before printing.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dicionario As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each foo As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dicionario(foo) = False
            Next
            Return dicionario
        End Get
    End Property
    ''' <summary>
    ''' The report is offered only for the Profissional teaching level.
    ''' </summary>
    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {NivelEnsino.Profissional}
        End Get
    End Property

    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The dialog calls VerificaImpressaoMapa005 through its PodeImprimir delegate and passes
    ''' whether every subject was chosen. All report work starts from that callback.
    ''' </summary>
    Private Sub Print()
        Dim janela As New JEscolherDisciplina_Todas_SeleccionadaProfissional()
        janela.PodeImprimir = AddressOf VerificaImpressaoMapa005
        janela.ShowDialog()

    End Sub


    ''' <summary>
    ''' Reads the three class IDs and their school years from the session. The course name and the
    ''' start/end text are looked up only from the first class.
    ''' </summary>
    Private Sub VerificaImpressaoMapa005(TodasAsDisciplinas As Boolean)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()

        Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(sessao.ReportProfissional.Cursos_IDTurma1)
        Dim IDTurma1 As Integer = sessao.ReportProfissional.Cursos_IDTurma1
        Dim IDTurma2 As Integer = sessao.ReportProfissional.Cursos_IDTurma2
        Dim IDTurma3 As Integer = sessao.ReportProfissional.Cursos_IDTurma3
        Dim Ano1 As String = sessao.ReportProfissional.Cursos_AnoLectivo1
        Dim Ano2 As String = sessao.ReportProfissional.Cursos_AnoLectivo2
        Dim Ano3 As String = sessao.ReportProfissional.Cursos_AnoLectivo3

        Dim IDMatriz As Integer = sessao.Report.FK_MatrizCurricular
        Dim IDDisciplina As Integer = sessao.Report.FK_Disciplina
        Dim NomeDisciplina As String = sessao.Report.Reporting_Nome_Disciplina

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(sessao.ReportProfissional.Cursos_IDTurma1)

        ' In batch mode each subject becomes its own PDF stream, and the streams are merged into
        ' one document at the end.
        If TodasAsDisciplinas = True Then
            Dim LStreamsParaJuntar As New List(Of System.IO.Stream)
            Dim LDisciplinas As List(Of InovarProfissionalDAL.DALDTOs.DTODisciplinasCurso) = (New CursoService).PreencheDisciplinasCursoDisponivel(IDTurma1, IDTurma2, IDTurma3)

            For Each disciplina In LDisciplinas
                ' A subject is skipped unless it has hours in at least one of the three curricular
                ' years. For example, hours of 0, 0 and 30 still print.
                If disciplina.Horas1Ano <> 0 Or disciplina.Horas2Ano <> 0 Or disciplina.Horas3Ano <> 0 Then
                    ' Passing True makes ImprimeMapa005 return a stream instead of delivering it.
                    ' It also returns Nothing quietly when the subject has no rows.
                    Dim Streamm As System.IO.Stream = ImprimeMapa005(disciplina.Fk_Disciplina, disciplina.IDMatrizCurricular, disciplina.NomeExtenso, NomeCurso, AnoInicioFim, IDTurma1, IDTurma2, IDTurma3, Ano1, Ano2, Ano3, True)
                    If Streamm Is Nothing = False Then
                        LStreamsParaJuntar.Add(Streamm)
                    End If
                End If
            Next
            ' The warning appears only once, and only when no subject produced a stream.
            If LStreamsParaJuntar.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Else
                ' The merged bytes are stored in _pdf, so the PDF property reflects the whole
                ' batch.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, LStreamsParaJuntar, False)
                If _send Then Me.SendFile(_pdf, "Relacao_Horas_Ano_Modulos.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Relacao_Horas_Ano_Modulos", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
            End If

        Else

            ' An ID of 0 in the session means no subject is selected, so nothing is printed.
            If IDDisciplina = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouADisciplina)
            Else
                ' The return value is ignored: with False the function delivers the PDF itself and
                ' returns Nothing.
                ImprimeMapa005(IDDisciplina, IDMatriz, NomeDisciplina, NomeCurso, AnoInicioFim, IDTurma1, IDTurma2, IDTurma3, Ano1, Ano2, Ano3, False)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Fills a Crystal report for one subject across the three classes. With GravarFicheiro True it
    ''' returns the PDF stream for merging. Otherwise it stores the bytes in _pdf, sends or
    ''' publishes them, and returns Nothing.
    ''' </summary>
    Private Function ImprimeMapa005(IDDisciplina As Integer, IDMatriz As Integer, NomeDisciplina As String, NomeCurso As String,
                                    AnoInicioFim As String, IDTurma1 As Integer, IDTurma2 As Integer, IDTurma3 As Integer,
                                    Ano1 As String, Ano2 As String, Ano3 As String, GravarFicheiro As Boolean) As System.IO.Stream

        Dim dtDisciplinas As New DataTable
        Dim StreamPDF As System.IO.Stream = Nothing
        Dim sessao = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()

        Me.Cursor = Cursors.WaitCursor
        ' IDComponente is fetched but not passed on to the report.
        Dim IDComponente As Integer = ServicoCurso.DaIDComponenteFormacaoPelaMatrizCurricular(IDMatriz)

        ' The row order of modules depends on the ConfigOrdemNAturalModulos setting passed to the
        ' query.
        dtDisciplinas = ServicoImpressoes.ImprimirRelacaoHorasDisciplinaModulo(IDTurma1, IDTurma2, IDTurma3, IDDisciplina, IDMatriz, app.Config_profissional.ConfigOrdemNAturalModulos)

        ' With no rows the cursor is reset before the early return. The warning is shown only in
        ' single mode, so a batch skips empty subjects silently.
        If dtDisciplinas.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            If GravarFicheiro = False Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            End If
            Return StreamPDF
        Else
            ' Using disposes the report document when the block ends. The export happens inside
            ' the block, before disposal.
            Using rpt As New P05_Relacao_Horas_Ano_Modulos
                ' Table 0 of the main report takes the query rows, and both subreports take the
                ' school logo table.
                rpt.Database.Tables(0).SetDataSource(dtDisciplinas)
                rpt.Subreports(0).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)
                rpt.Subreports(1).Database.Tables(0).SetDataSource(app.Escola_Profissional.LogotiposRelatoriosDataTable)

                ' Crystal formula text must be a literal, so each string is wrapped in single
                ' quotes. Names go through FazTexto; the year strings are inserted as they are.
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(app.Escola.NomeImpressao) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
                rpt.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"
                rpt.DataDefinition.FormulaFields("NomeDisciplina").Text = "'" & UtilsProfissional.FazTexto(NomeDisciplina) & "'"
                rpt.DataDefinition.FormulaFields("Ano10").Text = "'" & Ano1 & "'"
                rpt.DataDefinition.FormulaFields("Ano11").Text = "'" & Ano2 & "'"
                rpt.DataDefinition.FormulaFields("Ano12").Text = "'" & Ano3 & "'"

                ' Subreport 1 receives the model code and the licensing and company text.
                ' Subreport 0 receives the school, course and date span.
                rpt.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P005'"
                rpt.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios) & "'"
                rpt.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(app.Config_profissional.NomeEmpresaNosRelatorios) & "'"
                ' Concatenating the Boolean with "" yields True or False without quotes, so
                ' Crystal reads it as a boolean literal rather than a string.
                rpt.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = app.Config_profissional.MostraLicencaNosRelatorios & ""
                If GravarFicheiro = True Then
                    StreamPDF = rpt.ExportToStream(ExportFormatType.PortableDocFormat)
                Else
                    ' The single-subject export maps the PDF download type to a Crystal format and
                    ' converts the stream to a byte array before delivery.
                    _pdf = rpt.ExportToStream(InovarMais.Core.Shared.DownloadContentType.PDF.ToCrystalFormat()).ToByteArray
                    If _send Then Me.SendFile(_pdf, "Relacao_Horas_Ano_Modulos.pdf", InovarMais.Core.Shared.DownloadContentType.PDF) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Relacao_Horas_Ano_Modulos", ".pdf", InovarMais.Core.Shared.DownloadContentType.PDF))
                End If
            End Using

        End If
        ' Restores the cursor after a successful export. The empty case already reset it before
        ' returning.
        Me.Cursor = Cursors.Default
        Return StreamPDF
    End Function

End Class
