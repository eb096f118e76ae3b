' Builds a yearly report, one per class, of the hours students attended, and delivers it as a PDF
' or as zipped Excel files. Print opens a selection dialog, and the dialog calls back
' VerificaImprimirEmWord with the user's choices. That callback copies configuration and session
' values into fields, fills the class list and hands GeraMapa and MostrarPDFGerado to
' StartAsyncTask. GeraMapa renders one Crystal Reports document per class into _ListaPDF.
' MostrarPDFGerado then reports an error, warns when nothing was produced, or merges or zips the
' streams and sends them. GeraMapa reads only the copied fields, so they must be filled before the
' task starts.
Imports System.IO
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.DAL
Imports InovarServices.EnsinoBasico

Public Class P026
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True sends the result to the user as a download; False publishes it on Bus as a print
    ''' message instead. MostrarPDFGerado resets it to True after each run, so a later click on the
    ''' button downloads again.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the last delivered bytes, which the PDF property exposes. In Excel mode this is a zip
    ''' archive, not a PDF.
    ''' </summary>
    Private _pdf As Byte()

    Private ServicoCurso As New CursoService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService

    ''' <summary>
    ''' Copied from configuration and passed unchanged to ImprimirMapa026 for each class.
    ''' </summary>
    Private _ValorFormulaParaMinutosTempoLectivo As New Dictionary(Of Integer, Double)
    ''' <summary>
    ''' These report settings are copied from the application and session helpers in
    ''' VerificaImprimirEmWord, and GeraMapa uses only these copies.
    ''' </summary>
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = True
    Private _FormatoExcel As Boolean = False

    ''' <summary>
    ''' Class ids to render, rebuilt on every dialog confirmation.
    ''' </summary>
    Private _LTurmas As New List(Of Integer)
    ''' <summary>
    ''' One exported stream for each class that has rows; in Excel mode these are Excel streams
    ''' despite the name.
    ''' </summary>
    Private _ListaPDF As New List(Of Stream)
    Private _AnoCurricular123 As Boolean = False
    Private _SumariosPorHoraInicioFim As Boolean = False

    ''' <summary>
    ''' Empty means success; otherwise it holds the exception message and stack trace from GeraMapa,
    ''' which MostrarPDFGerado shows instead of a file.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P026"

        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "P026")

        Me.ButtonToolTip = "Relação de Horas Frequentadas pelos Alunos - Anual"
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub
    ''' <summary>
    ''' Interface entry point: records the delivery mode, then opens the same dialog as a button
    ''' click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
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
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every entry is False, so this report asks the caller for no preselected data; the
            ' dialog gathers the choices.
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(value) = False
            Next
            Return toReturn
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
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
        Dim form As Form = New JEscolherDadosP025
        ' The dialog invokes this callback with the "all classes" and "Excel" choices; nothing is
        ' generated until it does.
        CType(form, JEscolherDadosP025).PodeImprimir = AddressOf VerificaImprimirEmWord
        form.ShowDialog()
    End Sub
    Private Sub VerificaImprimirEmWord(TodasTurmas As Boolean, ImpExcel As Boolean)

        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim sessionHelper As SessionHelper = SessionHelper.GetFromSession()

        _FormatoExcel = ImpExcel

        _ValorFormulaParaMinutosTempoLectivo = appHelper.Config_profissional.ValorFormulaParaMinutosTempoLetivo
        _LogotiposRelatoriosDataTable = appHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = appHelper.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = appHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = appHelper.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = appHelper.Config_profissional.AnoCurricular123
        _SumariosPorHoraInicioFim = appHelper.Config_profissional.SumariosPorHoraInicioFim
        ' Both lists are cleared, so a second run from the same button does not repeat earlier
        ' classes or streams.
        _LTurmas.Clear()
        _ListaPDF.Clear()

        ' Each offered course carries up to three classes, each tagged with a school-year text.
        ' Select Case True takes the first case that matches the current year, so each course adds
        ' at most one class. For example, if only Ano2Texto matches, PK_Turma2 is added; a course
        ' with no match adds nothing.
        If TodasTurmas = True Then
            For Each curso As DALDTOs.DTOCursosOferecidos In ServicoCurso.PreencheCursosDisponiveis(sessionHelper.AnoLectivoProfissional.AnoLectivoInteiro, appHelper.Escola.ID, 2, appHelper.Config_profissional.AnoCurricular123)
                Select Case True
                    Case curso.Ano1Texto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(curso.PK_Turma1)
                    Case curso.Ano2Texto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(curso.PK_Turma2)
                    Case curso.Ano3Texto = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(curso.PK_Turma3)
                End Select
            Next
        Else
            ' A single class from the session's report selection, using the same first-match rule;
            ' if no year matches, the list stays empty and the user later gets the "no records"
            ' warning.
            Select Case True
                Case sessionHelper.ReportProfissional.Cursos_AnoLectivo1 = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                    _LTurmas.Add(sessionHelper.ReportProfissional.Cursos_IDTurma1)
                Case sessionHelper.ReportProfissional.Cursos_AnoLectivo2 = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                    _LTurmas.Add(sessionHelper.ReportProfissional.Cursos_IDTurma2)
                Case sessionHelper.ReportProfissional.Cursos_AnoLectivo3 = sessionHelper.AnoLectivoProfissional.AnoLectivoTexto
                    _LTurmas.Add(sessionHelper.ReportProfissional.Cursos_IDTurma3)
            End Select
        End If
        ' GeraMapa does the work, and MostrarPDFGerado runs after SetAsyncTaskAsFinished is
        ' reached.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 900, "", Nothing)
    End Sub
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            For a = 0 To _LTurmas.Count - 1
                Dim idTurma As Integer = _LTurmas(a)
                Dim nomeTurma As String = ServicoTurma.DaNomeDaTurma(idTurma, _AnoCurricular123)

                ' A class with no rows is skipped, so it adds no stream and no page.
                Dim dtAlunos As DataTable = ServicoImpressoes.ImprimirMapa026(idTurma, _ValorFormulaParaMinutosTempoLectivo, False, _SumariosPorHoraInicioFim)
                If dtAlunos.Rows.Count = 0 Then
                    Continue For
                End If
                Dim nomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(idTurma)

                Dim Stream As Stream = Nothing
                Dim report As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
                ' The configuration flag selects the layout: False uses the standard layout, and
                ' True uses the SemTempo variant.
                If _SumariosPorHoraInicioFim = False Then
                    report = New P026_Relacao_Horas_Frequentadas_Alunos_Anual
                Else
                    report = New P026_RelacaoHorasFrequentadasAlunosAnualSemTempo
                End If

                ' Using disposes each report at the end of its iteration; only the exported stream
                ' is kept in _ListaPDF.
                Using report

                    report.Database.Tables(0).SetDataSource(dtAlunos)

                    ' Both subreports read the logo table. Subreport 0 receives school, course and
                    ' year fields, and subreport 1 receives the model name and licensing fields.
                    report.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
                    report.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

                    ' Text values are wrapped in single quotes so the formula evaluates as a
                    ' string literal.
                    report.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
                    report.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(nomeCurso) & "'"
                    report.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(idTurma) & "'"

                    report.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(nomeTurma) & "'"
                    report.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
                    ' Booleans are concatenated without quotes, so the formula becomes the literal
                    ' True or False.
                    report.DataDefinition.FormulaFields("RelatorioExcel").Text = "" & _FormatoExcel & ""

                    report.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P026'"
                    report.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(_LicenciadoNosRelatorios) & "'"

                    report.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(_NomeEmpresaNosRelatorios) & "'"
                    report.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = "" & _MostraLicencaNosRelatorios & ""
                    If _FormatoExcel Then
                        Stream = report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.Excel)
                    Else
                        Stream = report.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                    End If

                    ' A null export is skipped, so _ListaPDF holds only real streams.
                    If Stream IsNot Nothing Then
                        _ListaPDF.Add(Stream)
                    End If

                End Using

            Next

        Catch ex As Exception
            ' Any failure stops the loop; streams produced earlier remain in the list, but only
            ' the error is shown.
            _ErroBarraProgresso = ex.Message.ToString() & vbNewLine & vbNewLine & ex.StackTrace.ToString()
        Finally
            ' Marking the task finished here lets the completion step run on both the success and
            ' the error path.
            SetAsyncTaskAsFinished()
        End Try
    End Sub
    Private Sub MostrarPDFGerado()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        Else
            ' With no streams, the user gets a warning and no file is sent. _send is reset here
            ' because the early Return skips the reset at the end.
            If _ListaPDF.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                _send = True
                Return
            End If
            If _FormatoExcel Then
                ' In Excel mode, each stream becomes an .xls entry in one zip file, which is
                ' downloaded or published depending on _send.
                _pdf = Zip.CompressStreamsToByteArray(_ListaPDF, ".xls")
                If _send Then SendFile(_pdf, "Horas_Frequentadas_Alunos_Anual.zip", DownloadContentType._zip) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Frequentadas_Alunos_Anual", ".zip", DownloadContentType._zip))
            Else
                ' In PDF mode, all per-class PDFs are joined into one document before delivery.
                _pdf = Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False)
                If _send Then SendFile(_pdf, "Horas_Frequentadas_Alunos_Anual.pdf", DownloadContentType._pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Horas_Frequentadas_Alunos_Anual", ".pdf", DownloadContentType._pdf))
            End If
        End If
        _send = True

    End Sub
End Class
