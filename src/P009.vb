' Builds a report of the hours each student attended per class, with one Crystal Reports document
' per class (two when the class has more than 15 disciplines). Each document is exported as PDF or
' Excel, and the set is delivered as one merged PDF or as a zip. A click opens a date-range dialog
' whose callback, CheckImpressao, copies school, session and configuration values into fields,
' collects the class IDs and starts an asynchronous task. That task runs GeraMapa, which queries
' each class and calls GeraRelatorio; GeraRelatorio fills the report formulas and appends the
' exported stream to _ListaPDF. When the task ends, MostrarPDFGerado shows the error, warns that
' there is no data, or delivers the files.
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarProfissionalDAL.DAL
Imports InovarMais.Core.Web
Imports InovarMais.Reporting
Imports InovarMais.Core.Shared
Imports CrystalDecisions.Shared
Imports InovarServices
Imports InovarServices.EnsinoBasico
Public Class P009
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' True means the result is downloaded and False means it is published on the bus. Print(send)
    ''' overwrites it, and later button clicks keep whatever value was set last.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Set in the constructor. When True, the classes come from the report menu selection; its
    ''' negation is passed to the dialog's PopulateForm.
    ''' </summary>
    Private _VeioDoMenuRelatorios As Boolean = False
    Private ServicoImpressoes As InovarProfissionalDAL.DAL.ImpressoesService = New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoTurma As InovarProfissionalDAL.DAL.TurmaService = New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoCurso As InovarProfissionalDAL.DAL.CursoService = New InovarProfissionalDAL.DAL.CursoService
    Private ServicoMatricula As InovarProfissionalDAL.DAL.MatriculaService = New InovarProfissionalDAL.DAL.MatriculaService
    Private sMNew As InovarProfissionalDAL.DAL.MatriculaServiceNew = New InovarProfissionalDAL.DAL.MatriculaServiceNew

    ''' <summary>
    ''' CheckImpressao fills the fields from here down to _IncluirDisciplinaFCT before the async
    ''' task starts, so GeraMapa and GeraRelatorio read a snapshot instead of the session.
    ''' </summary>
    Private _LogotiposRelatoriosDataTable As System.Data.DataTable = New System.Data.DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _ValorFormulaParaMinutosTempoLectivo As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = True
    Private _IDEscola As Integer = 0

    ''' <summary>
    ''' Class IDs in the order the reports are generated; cleared on each CheckImpressao call.
    ''' </summary>
    Private _LTurmas As New List(Of Integer)
    Private _DataInicio As Date
    Private _DataFim As Date
    Private _ValorFormulaMinutosTempos As Double = 0.0

    ''' <summary>
    ''' One exported stream per generated report, in class order, which MostrarPDFGerado merges or
    ''' zips. CheckImpressao clears it so a new run carries no reports from the previous one.
    ''' </summary>
    Private _ListaPDF As List(Of Stream) = New List(Of Stream)
    Private _IncluirFaltasRecuperadas As Boolean = False
    Private _FormatoExcel As Boolean = False

    Private _AnoCurricular123 As Boolean = False
    Private _IncluirSumariosNormaisFCT As Boolean
    Private _SumariosPorHoraInicioFim As Boolean = False
    Private _FaltasRecuperadasPelaDataSumario As Boolean = False
    Private _IncluirDisciplinaFCT As Boolean = True

    ''' <summary>
    ''' Holds the full exception text from GeraMapa. If it is not blank, MostrarPDFGerado shows it
    ''' and sends no output.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Public Sub New(ByVal nomeMenu As String, ByVal VeioDoMenuRelatorios As Boolean)
        NomeOriginalBotao = "P009"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, "P009")
        Me.ButtonToolTip = "Relação de Horas Frequentadas pelos Alunos"
        _VeioDoMenuRelatorios = VeioDoMenuRelatorios
        ' The click handler is the parameterless Print, so a click opens the dialog directly and
        ' uses the current _send.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Entry point for the report host: it stores the delivery mode and then opens the dialog.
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
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every enum value starts at False so the dictionary has a key for each one; only
            ' Turma and Turmas are switched on.
            For Each item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(item) = False
            Next
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Turmas) = True
            Return res
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.Profissional}
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Sub Print()
        Dim sh As SessionHelper = SessionHelper.GetFromSession()

        Dim dados As JEscolherDadosP009 = New JEscolherDadosP009
        ' The dialog range starts on 1 September of the session's integer school year. Because +
        ' binds tighter than &, the next line adds 1 to the year before concatenating, giving 31
        ' August of the following year.
        dados.Data_Minima = Utils.CDateMinha("01-09-" & sh.AnoLectivoProfissional.AnoLectivoInteiro)
        dados.Data_Maxima = Utils.CDateMinha("31-08-" & sh.AnoLectivoProfissional.AnoLectivoInteiro + 1)
        ' The dialog calls CheckImpressao with the user's choices when printing is confirmed.
        dados.PodeImprimir = AddressOf CheckImpressao
        dados.PopulateForm(Not (_VeioDoMenuRelatorios))
        dados.ShowDialog()
    End Sub

    Private Sub CheckImpressao(DataDe As Date, DataAte As Date, IncluirFaltasRecuperadas As Boolean, FormatoExcel As Boolean, TodasTurmas As Boolean, IncluirSumariosNormaisFCT As Boolean, FaltasRecuperadasPelaDataSumario As Boolean, IncluirDisciplinaFCT As Boolean)
        Dim sh As SessionHelper = SessionHelper.GetFromSession()
        Dim ash As ApplicationHelper = ApplicationHelper.GetFromApplication()
        _LogotiposRelatoriosDataTable = ash.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = ash.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = sh.AnoLectivoProfissional.AnoLectivoTexto
        _ValorFormulaParaMinutosTempoLectivo = ash.Config_profissional.ValorFormulaParaMinutosTempoLetivo
        _LicenciadoNosRelatorios = ApplicationHelper.GetFromApplication.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = ash.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = ash.Config_profissional.MostraLicencaNosRelatorios
        _IDEscola = ash.Escola.ID

        _DataInicio = DataDe
        _DataFim = DataAte
        _IncluirFaltasRecuperadas = IncluirFaltasRecuperadas
        _FormatoExcel = FormatoExcel
        _LTurmas.Clear()

        _ListaPDF.Clear()
        _AnoCurricular123 = ash.Config_profissional.AnoCurricular123
        _IncluirSumariosNormaisFCT = IncluirSumariosNormaisFCT
        _SumariosPorHoraInicioFim = ash.Config_profissional.SumariosPorHoraInicioFim
        _FaltasRecuperadasPelaDataSumario = FaltasRecuperadasPelaDataSumario
        _IncluirDisciplinaFCT = IncluirDisciplinaFCT

        ' From the report menu, the selected classes are used if there are any, otherwise the
        ' single FK_Turma. Outside that menu, either all available courses are used or only the
        ' session's current course.
        If _VeioDoMenuRelatorios Then
            If sh.Report.Turmas.Count > 0 Then
                _LTurmas.AddRange(sh.Report.Turmas.Select(Function(x) x.Key))
            Else
                _LTurmas.Add(sh.Report.FK_Turma)
            End If
        Else
            If TodasTurmas Then
                ' For each course, Select Case True takes the first of the three year slots whose
                ' year text equals the current school year. For example, if only Ano2Texto
                ' matches, PK_Turma2 is added. A course with no matching slot adds nothing.
                For Each it In ServicoCurso.PreencheCursosDisponiveis(sh.AnoLectivoProfissional.AnoLectivoInteiro, _IDEscola, 2, _AnoCurricular123)
                    Select Case True
                        Case it.Ano1Texto = sh.AnoLectivoProfissional.AnoLectivoTexto
                            _LTurmas.Add(it.PK_Turma1)
                        Case it.Ano2Texto = sh.AnoLectivoProfissional.AnoLectivoTexto
                            _LTurmas.Add(it.PK_Turma2)
                        Case it.Ano3Texto = sh.AnoLectivoProfissional.AnoLectivoTexto
                            _LTurmas.Add(it.PK_Turma3)
                    End Select
                Next
            Else
                ' Applies the same first-match rule to the course chosen in the session, so at
                ' most one class is added.
                Select Case True
                    Case sh.ReportProfissional.Cursos_AnoLectivo1 = sh.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(sh.ReportProfissional.Cursos_IDTurma1)
                    Case sh.ReportProfissional.Cursos_AnoLectivo2 = sh.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(sh.ReportProfissional.Cursos_IDTurma2)
                    Case sh.ReportProfissional.Cursos_AnoLectivo3 = sh.AnoLectivoProfissional.AnoLectivoTexto
                        _LTurmas.Add(sh.ReportProfissional.Cursos_IDTurma3)
                End Select
            End If
        End If

        ' GeraMapa runs as a background task, and MostrarPDFGerado runs once the task is marked
        ' finished.
        StartAsyncTask(AddressOf GeraMapa, AddressOf MostrarPDFGerado, 300, "", Nothing)
    End Sub

    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            ' Any exception leaves this loop, so classes after the failing one get no report.
            For i As Integer = 0 To _LTurmas.Count - 1

                Dim IDTurma As Integer = _LTurmas(i)

                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(IDTurma, _AnoCurricular123)
                Dim DTDisciplinas As List(Of String) = ServicoMatricula.DaListaDisciplinasPautaTurma(IDTurma, _IncluirDisciplinaFCT)
                Dim TodasOfertasCurriculares As New List(Of String)
                If _IncluirDisciplinaFCT Then
                    TodasOfertasCurriculares = ServicoMatricula.DaListaValoresOfertaCurricular(IDTurma)
                Else
                    TodasOfertasCurriculares = sMNew.DaListaValoresOfertaCurricular_SemFCT(IDTurma, 29)
                End If

                ' Pads the list to at least 16 entries. The loop runs from Count to 15 inclusive,
                ' so 10 disciplines get 6 "0# " placeholders at indices 10–15. A list of exactly
                ' 15 is not padded, and GeraRelatorio needs at least 15 entries.
                If DTDisciplinas.Count < 15 Then
                    For it As Integer = DTDisciplinas.Count To 15
                        DTDisciplinas.Add("0# ")
                    Next
                End If

                Dim dtResumido As DataTable

                ' The query receives the padded list, so the table's columns follow the same
                ' discipline order as the Disc headers.
                dtResumido = ServicoImpressoes.ImprimirRelacaoHorasDisciplinaModuloAlunos(IDTurma, _DataInicio, _DataFim, DTDisciplinas, TodasOfertasCurriculares, _ValorFormulaParaMinutosTempoLectivo, _IncluirFaltasRecuperadas, _IncluirSumariosNormaisFCT, _SumariosPorHoraInicioFim, _FaltasRecuperadasPelaDataSumario)

                ' Rows.Count is converted to Boolean: zero rows gives False, and the class is
                ' skipped without producing a report.
                If dtResumido.Rows.Count Then

                    Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(IDTurma)
                    Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(IDTurma)

                    'Verificação: se o tamanho da lista de disciplinas que está passando for maior que 16, então 
                    'divide em duas tabelas pq passou do limite máximo do crystal de alterar largura das colunas

                    Dim Divide As Boolean = False

                    ' Splits into two reports only if a real discipline sits past the 15th
                    ' position. A padded list has 16 entries with a placeholder at index 15 and is
                    ' not split; a longer list always is.
                    If DTDisciplinas.Count = 16 Then
                        If DTDisciplinas(15) <> "0# " Then
                            Divide = True
                        End If

                    ElseIf DTDisciplinas.Count > 16 Then
                        Divide = True
                    End If

                    If Divide Then

                        'Gera a primeira tabela das 15 horas primeiras
                        GeraRelatorio(NomeCurso, AnoInicioFimCurso, NomeTurma, dtResumido, DTDisciplinas)
                        'Remove a primeira Lista de disciplinas
                        For it As Integer = 1 To 15
                            ' Removing index 0 fifteen times drops the first 15 disciplines, and
                            ' the rest shift to the front.
                            DTDisciplinas.RemoveAt(0)
                        Next

                        ' Re-pads the remainder. For example, with 20 disciplines, 5 remain, 11
                        ' placeholders are added to make 16, and the second report shows
                        ' disciplines 16–20 with 10 blank headers.
                        If DTDisciplinas.Count < 15 Then
                            For it As Integer = DTDisciplinas.Count To 15
                                DTDisciplinas.Add("0# ")
                            Next
                        End If

                        'Remove as 15 primeiras colunas de T e H da dtResumido e renomeia as restantes colunas a partir do T16-H16 para novamente
                        'serem novamente o T1/H1 e o T15/H15 até se acabar as 30 colunas.
                        For it As Integer = 1 To 15
                            ' Drops the T/H column pairs of the first 15 disciplines so the second
                            ' report can reuse the same T1–H15 fields.
                            dtResumido.Columns.Remove("T" & it)
                            dtResumido.Columns.Remove("H" & it)
                        Next

                        dtResumido.AcceptChanges()

                        For it As Integer = 16 To 30
                            ' Renaming needs columns T16–T30 and H16–H30 to exist. If one is
                            ' missing, Columns returns Nothing, the assignment throws, and the
                            ' Catch below records the error.
                            dtResumido.Columns("T" & it).ColumnName = "T" & it - 15 'começa em 1
                            dtResumido.Columns("H" & it).ColumnName = "H" & it - 15 'começa em 1
                        Next
                        'Guarda as alterações efectuadas na datatable
                        dtResumido.AcceptChanges()

                        ' GeraRelatorio reads only list indices 0–14, so this second report covers
                        ' disciplines 16 to 30 and nothing beyond that.
                        GeraRelatorio(NomeCurso, AnoInicioFimCurso, NomeTurma, dtResumido, DTDisciplinas)
                    Else
                        'Senão só gera uma tabela num relatório 
                        GeraRelatorio(NomeCurso, AnoInicioFimCurso, NomeTurma, dtResumido, DTDisciplinas)
                    End If
                End If
            Next
        Catch ex As Exception
            ' The text is kept for MostrarPDFGerado, because the task cannot show a message
            ' itself.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success and on failure, so the completion callback always fires.
            SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Fills one report for one class and appends its exported stream to _ListaPDF. DT must carry
    ''' columns T1–T15/H1–H15 matching the first 15 entries of ListaDisciplinas.
    ''' </summary>
    Private Sub GeraRelatorio(NomeCurso As String, AnoInicioFimCurso As String, NomeTurma As String, DT As DataTable, ListaDisciplinas As List(Of String))

        ' The subtitle is empty unless recovered absences are included; it then names which date
        ' those recoveries are counted by.
        Dim TextoFaltas As String = ""
        If _IncluirFaltasRecuperadas Then
            If _FaltasRecuperadasPelaDataSumario Then
                TextoFaltas = " (Com Faltas Recuperadas - pela data da falta)"
            Else
                TextoFaltas = " (Com Faltas Recuperadas - pela data da medida)"
            End If
        End If

        Dim _EscolaReportStream As Stream = Nothing
        Dim EscolaReportDocument As ReportDocument = Nothing

        ' With SumariosPorHoraInicioFim configured, the other report layout is used.
        If _SumariosPorHoraInicioFim = False Then
            EscolaReportDocument = New P09_Relacao_Horas_Frequentadas_Alunos_()
        Else
            EscolaReportDocument = New P09_RelacaoHorasFrequentadasAlunosSemTempo()
        End If

        ' The Using block disposes the report document once it has been exported; only the stream
        ' is kept.
        Using EscolaReportDocument
            ' The main table gets the class data; both subreports read the logo table loaded from
            ' the school.
            EscolaReportDocument.Database.Tables(0).SetDataSource(DT)
            EscolaReportDocument.Subreports(0).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)
            EscolaReportDocument.Subreports(1).Database.Tables(0).SetDataSource(_LogotiposRelatoriosDataTable)

            ' Wrapping the value in single quotes makes the formula a Crystal string literal.
            EscolaReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(_EscolaNomeEscolaImpressao) & "'"
            EscolaReportDocument.Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
            EscolaReportDocument.Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFimCurso & "'"
            EscolaReportDocument.DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"

            EscolaReportDocument.DataDefinition.FormulaFields("AnoLectivo").Text = "'" & _AnoLectivoTexto & "'"
            EscolaReportDocument.DataDefinition.FormulaFields("DatadeXaY").Text = "'De " & _DataInicio.ToShortDateString & " Até " & _DataFim.ToShortDateString & "'"
            EscolaReportDocument.DataDefinition.FormulaFields("FaltasRecuperadas").Text = "'" & TextoFaltas & "'"
            ' The Boolean is implicitly converted to the text True or False, which the formula
            ' reads as a Boolean literal.
            EscolaReportDocument.DataDefinition.FormulaFields("RelatorioExcel").Text = _FormatoExcel
            For it As Integer = 0 To 14
                ' Each entry is split on "#", and the text after it becomes header Disc1–Disc15. A
                ' "0# " placeholder yields a blank header.
                Dim splt() = Split(ListaDisciplinas(it), "#")
                EscolaReportDocument.DataDefinition.FormulaFields("Disc" & (it + 1) & "").Text = splt(1).ToCrystal
            Next

            EscolaReportDocument.Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P009'"
            EscolaReportDocument.Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = _LicenciadoNosRelatorios.ToCrystal
            EscolaReportDocument.Subreports(1).DataDefinition.FormulaFields("Empresa").Text = _NomeEmpresaNosRelatorios.ToCrystal
            EscolaReportDocument.Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = _MostraLicencaNosRelatorios

            'Exportações dos diferentes formatos
            If _FormatoExcel Then
                ' Each export produces a separate stream, so an Excel run yields one workbook per
                ' report.
                _EscolaReportStream = EscolaReportDocument.ExportToStream(ExportFormatType.Excel)
            Else
                _EscolaReportStream = EscolaReportDocument.ExportToStream(ExportFormatType.PortableDocFormat)
            End If

            ' Only non-null exports are kept, which keeps the list count equal to the number of
            ' usable reports.
            If Not _EscolaReportStream Is Nothing Then
                _ListaPDF.Add(_EscolaReportStream)
            End If
        End Using
    End Sub

    Private Sub MostrarPDFGerado()

        ' An error takes precedence over partial output, even if some streams were produced before
        ' the failure.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
        ElseIf _ListaPDF.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
        Else
            ' True downloads the file through SendFile; otherwise the same bytes are published as
            ' an ImprimeRelatorio message tagged with this session's ID.
            If _send = True Then
                If _FormatoExcel Then
                    ' Excel reports are zipped as separate .xls entries, while PDF reports are
                    ' merged into a single PDF.
                    Me.SendFile(Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Horas_Frequentadas_Alunos.zip", DownloadContentType.Zip)
                Else
                    Me.SendFile(Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Horas_Frequentadas_Alunos.pdf", DownloadContentType.Pdf)
                End If
            Else
                If _FormatoExcel Then
                    ' Publishes the same zip or merged PDF as the download branch; only the name
                    ' and extension are passed separately here.
                    Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Zip.CompressStreamsToByteArray(_ListaPDF, ".xls"), "Horas_Frequentadas_Alunos", ".zip", DownloadContentType.Zip))
                Else
                    Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, Utils.JuntarVariosPDFsNumSo(Me, _ListaPDF, False), "Horas_Frequentadas_Alunos", ".pdf", DownloadContentType.Pdf))
                End If
            End If
        End If
    End Sub

End Class
