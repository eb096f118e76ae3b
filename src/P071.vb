' Builds a landscape A3 absence report for a class and delivers it as PDF or Word. A button click
' runs Print, which checks that a class is selected in the session and opens a dialog limited to
' the school year, with ImprimeMapa071 as its callback. ImprimeMapa071 works out which class ids
' to cover, builds a padded subject list, fetches the absence table and adds per-row totals. With
' more than 15 subjects it splits the data into two pages. Imprime fills a Crystal Reports
' document and either returns the export as a stream or delivers it directly, and _send decides
' whether delivery goes through SendFile or a bus message.
Imports System.IO
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports InovarMais.Core.Shared

Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Imports InovarMais.Reporting
Imports InovarServices.CrystalReportsExtensions

Imports InovarProfissionalDAL
Imports InovarProfissionalDAL.ViewModels

Public Class P071
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' When True, finished files go out through SendFile. When False, they are published on Bus as
    ''' an ImprimeRelatorio message. It starts as True.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' The caller's choice holds only while Print() runs and is then reset to True, so later runs
    ''' send files again.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
        _send = True
    End Sub
#Region "IAmReportButton"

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
    ''' Every ReportDataNeeded value is mapped to False, so this report requests none of that data.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each p As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(p) = False
            Next

            Return ret
        End Get
    End Property

    ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EnsinoProfissional}
        End Get
    End Property

    ''' <summary>
    ''' Holds the bytes of the most recent export, which may be a PDF, a Word document or a zip. It
    ''' is Nothing until a report has been produced.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _pdf() As Byte
#End Region

    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService

    Sub New(nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P071"
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Mapa de Faltas"

        ' Button clicks run the private parameterless Print.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()
        ' A class must be chosen in the session first. Without one the run stops before the dialog
        ' opens.
        If SessionHelper.GetFromSession.Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a Turma.", "Impressões")
            Exit Sub
        End If

        Dim Session = SessionHelper.GetFromSession()

        Dim f As New JEscolherDadosP071
        ' For school year N the dialog's range is 01-09-N to 31-08-(N+1). In VB, + binds tighter
        ' than &, so the year is incremented before it is concatenated.
        f.Data_Minima = Utils.CDateMinha("01-09-" & Session.AnoLectivoProfissional.AnoLectivoInteiro)
        f.Data_Maxima = Utils.CDateMinha("31-08-" & Session.AnoLectivoProfissional.AnoLectivoInteiro + 1)
        ' The dialog calls ImprimeMapa071 with the dates, percentage value and text, and the
        ' output and ordering options the user picked.
        f.PodeImprimir = AddressOf ImprimeMapa071
        f.PopulateForm()
        f.ShowDialog()
        f.Dispose()
    End Sub

    Private Sub ImprimeMapa071(DataDe As DateTime, DataAte As DateTime, PercFJNumero As Decimal, PercFJTexto As String, Word As Boolean, NumeroOrdemTurma As Boolean, apenasAlunoTurmaCorrenteAnoLetivo As Boolean)
        Dim DT As New DataTable
        Dim ListaMS As New List(Of Stream)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        Dim AppH As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Me.Cursor = Cursors.WaitCursor

        Dim MediaAnualTexto As String = PercFJTexto
        Dim MediaAnualNumero As Decimal = PercFJNumero

        Dim CT As Integer
        '
        ' Ir buscar as turmas do curso 
        '
        ' Se apenasAlunoTurmaCorrenteAnoLetivo = PRETENDO UMA INDIVIDUAL DE ALUNO E IMPRIMO APENAS A TURMA ATUAL DO ALUNO, SENÂO IMPRIMO TODAS AS FALTAS DO ALUNO
        '
        Dim _IDTurma As Integer = sessao.Report.FK_Turma
        ' Gets the class name and the configured time mode. The time mode picks the integer or
        ' fractional totals here and the report layout in Imprime.
        Dim _NomeTurma As String = ServicoTurma.DaNomeDaTurma(_IDTurma, AppH.Config_profissional.AnoCurricular123)
        Dim SumariosPorHoraInicioFim As Boolean = AppH.Config_profissional.SumariosPorHoraInicioFim
        ' L3Turmas holds the class ids passed to the absence query. ListaAnosTurmas holds the
        ' classes whose subjects are listed.
        Dim L3Turmas As New List(Of Integer)
        Dim ListaAnosTurmas As New List(Of Integer)
        If apenasAlunoTurmaCorrenteAnoLetivo Then
            'ListaAnosTurmas: Vou ter todas as disciplinas que o aluno teve na turma
            ListaAnosTurmas.Add(_IDTurma)
            L3Turmas.Add(_IDTurma)
        Else
            ' The selected class's year decides how many of the course's class ids are used: year
            ' 10 takes the first, 11 the first two, and 12 all three. For any other year
            ' ListaAnosTurmas stays empty.
            L3Turmas = ServicoTurma.DaLista3TurmasCurso(_IDTurma, AppH.Escola.ID)
            Select Case ServicoTurma.DaAnoDaTurmas(_IDTurma)
                Case 10
                    'ListaAnosTurmas: Vou ter todas as disciplinas que o aluno teve no 10º,11º,12º
                    ListaAnosTurmas.Add(L3Turmas(0))
                Case 11
                    'ListaAnosTurmas: Vou ter todas as disciplinas que o aluno teve no 10º,11º,12º
                    ListaAnosTurmas.Add(L3Turmas(0))
                    ListaAnosTurmas.Add(L3Turmas(1))
                Case 12
                    'ListaAnosTurmas: Vou ter todas as disciplinas que o aluno teve no 10º,11º,12º
                    ListaAnosTurmas.Add(L3Turmas(0))
                    ListaAnosTurmas.Add(L3Turmas(1))
                    ListaAnosTurmas.Add(L3Turmas(2))
            End Select
        End If
        '
        ' Disciplinas / tempos / % faltas
        '
        Dim ListaDisciplinas As New List(Of String)
        ' Each entry is '#'-separated. Only fields 0, 1 and 4 are kept, so Imprime later reads
        ' them as positions 0 (CInt), 1 (the name) and 2 (CInt).
        Dim ListaStr = ServicoTurma.DaListaDisciplinasTurma3Anos(ListaAnosTurmas, True)
        For CT2 As Integer = 0 To ListaStr.Count - 1
            Dim s = Split(ListaStr(CT2), "#")
            ListaDisciplinas.Add(s(0) & "#" & s(1) & "#" & s(4))
        Next
        ' CT keeps the real subject count before padding. It decides below whether the report
        ' needs one page or two.
        CT = ListaDisciplinas.Count
        ' Pads the list to 21 entries with "0##0" placeholders. For example, 12 subjects get 9
        ' placeholders. Imprime reads indices 0 to 14, so at least 15 entries are needed.
        For CT2 As Integer = ListaDisciplinas.Count To 20
            ListaDisciplinas.Add("0##0")
        Next

        ' The dates are passed as short date strings in the current culture.
        DT = ServicoImpressoes.ImprimirMapa071(AppH.Escola.ID, ListaDisciplinas, _IDTurma, DataDe.ToShortDateString, DataAte.ToShortDateString, L3Turmas, SumariosPorHoraInicioFim)

        ' With no rows there is nothing to print. The cursor is restored before the early exit.
        If DT.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W("Não existem faltas para Imprimir.", "Impressões")
            Exit Sub
        End If

        If NumeroOrdemTurma Then
            DT.OrderBy("NumOrdemTurma", True)
        Else
            DT.OrderBy("Nome", True)
        End If
        Dim Curso = ServicoCurso.DaNomeCursoPelaTurma(_IDTurma)
        Dim AnoCurso = ServicoTurma.DaAnoInicioFimCurso(_IDTurma)

        ' The total columns take FI_1's type, so they hold integers or doubles to match the
        ' absence columns.
        Dim Tipo As Type = DT.Columns("FI_1").DataType
        DT.Columns.Add("T_FJ", Tipo)
        DT.Columns.Add("T_FI", Tipo)
        DT.Columns.Add("T_FT", Tipo)

        ' Sums the 30 per-subject columns of justified, unjustified and total absences for each
        ' student, with 0 as the fallback value. When summaries use start and end times, values
        ' can be fractional, so the sums use Double.
        If Not SumariosPorHoraInicioFim Then
            For Each oROW As DataRow In DT.Rows
                Dim _tfi As Integer = 0
                Dim _tfj As Integer = 0
                Dim _tft As Integer = 0

                For CX As Integer = 1 To 30
                    _tfi = _tfi + oROW.Try("FI_" & CX, 0)
                    _tfj = _tfj + oROW.Try("FJ_" & CX, 0)
                    _tft = _tft + oROW.Try("FT_" & CX, 0)
                Next
                oROW("T_FI") = _tfi
                oROW("T_FJ") = _tfj
                oROW("T_FT") = _tft
            Next
        Else
            For Each oROW As DataRow In DT.Rows
                Dim _tfi As Double = 0
                Dim _tfj As Double = 0
                Dim _tft As Double = 0

                For CX As Integer = 1 To 30
                    _tfi = _tfi + oROW.Try(Of Double)("FI_" & CX, 0)
                    _tfj = _tfj + oROW.Try(Of Double)("FJ_" & CX, 0)
                    _tft = _tft + oROW.Try(Of Double)("FT_" & CX, 0)
                Next
                oROW("T_FI") = _tfi
                oROW("T_FJ") = _tfj
                oROW("T_FT") = _tft
            Next
        End If


        ' Commits the added totals, so the table holds no pending row changes when it is handed to
        ' the report.
        DT.AcceptChanges()
        '
        ' Dividir o relatório em 2 paginas
        '  para não distorcer a grelha de tempos por disciplina
        '
        If CT <= 15 Then
            ' Up to 15 real subjects fit on one page. With GravarFicheiro False, Imprime delivers
            ' the file itself and returns Nothing.
            Dim ms1 As Stream = Imprime(False, Word, DT, Curso, AnoCurso, _IDTurma, _NomeTurma, DataDe, DataAte, MediaAnualNumero, MediaAnualTexto, ListaDisciplinas)
        Else
            '
            ' Copiar datatable, e lista das disciplinas
            ' cortando depois a 1ª pagina entre as colunas FI_15 e FJ_16
            '
            Dim DT2 As DataTable = DT.Copy
            ' The second page uses a copy of the table and subject list. The first page keeps the
            ' originals.
            Dim ListaDisciplinas2 As List(Of String) = ListaDisciplinas.Clone

            ' Drops the first 15 subjects' columns and list entries. For example, 18 real subjects
            ' padded to 21 leave 6 entries (3 real, 3 placeholders), which are padded back to 21
            ' below.
            For CT2 As Integer = 1 To 15
                DT2.Columns.Remove("FJ_" & CT2)
                DT2.Columns.Remove("FI_" & CT2)
                DT2.Columns.Remove("FT_" & CT2)
                DT2.AcceptChanges()

                ListaDisciplinas2.RemoveAt(0)
            Next
            For CT2 As Integer = ListaDisciplinas2.Count To 20
                ListaDisciplinas2.Add("0##0")
            Next

            ' Renames columns 16 to 30 to 1 to 15, so the report's fixed field names bind to the
            ' second page's subjects. The table must contain columns up to 30.
            For CT2 As Integer = 16 To 30
                DT2.Columns("FJ_" & CT2).ColumnName = "FJ_" & (CT2 - 15)
                DT2.Columns("FI_" & CT2).ColumnName = "FI_" & (CT2 - 15)
                DT2.Columns("FT_" & CT2).ColumnName = "FT_" & (CT2 - 15)
                DT2.AcceptChanges()
            Next
            ' The first page uses the full table and list. Imprime only reads the first 15
            ' subjects and their columns.
            Dim msTMP As Stream = Imprime(True, Word, DT, Curso, AnoCurso, _IDTurma, _NomeTurma, DataDe, DataAte, MediaAnualNumero, MediaAnualTexto, ListaDisciplinas)
            If msTMP IsNot Nothing Then ListaMS.Add(msTMP)

            msTMP = Imprime(True, Word, DT2, Curso, AnoCurso, _IDTurma, _NomeTurma, DataDe, DataAte, MediaAnualNumero, MediaAnualTexto, ListaDisciplinas2)
            If msTMP IsNot Nothing Then ListaMS.Add(msTMP)

            ' The count is used as a Boolean, so any nonzero count counts as true.
            If ListaMS.Count Then
                If Word Then
                    ' The Word pages are zipped as .doc files. The PDF pages are merged into one
                    ' document. The result is kept in _pdf either way.
                    _pdf = Zip.CompressStreamsToByteArray(ListaMS, ".doc")
                    If _send Then SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.zip", DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".zip", DownloadContentType.Word))
                Else
                    _pdf = Utils.JuntarVariosPDFsNumSo(Me, ListaMS, False)
                    If _send Then SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".pdf", DownloadContentType.Pdf))
                End If
            End If

        End If
        ' Restores the cursor after both the one-page and the two-page paths.
        Me.Cursor = Cursors.Default
    End Sub


    ''' <summary>
    ''' Fills one report page. With GravarFicheiro True it returns the exported stream so the caller
    ''' can combine pages. Otherwise it stores the bytes in _pdf, sends or publishes them, and
    ''' returns Nothing.
    ''' </summary>
    Private Function Imprime(
                    GravarFicheiro As Boolean,
                    Word As Boolean,
                    DT As DataTable,
                    NomeCurso As String,
                    AnoInicioFim As String,
                    _IDTurma As Integer,
                    NomeTurma As String,
                    DataDe As DateTime,
                    DataAte As DateTime,
                    Percentagem7_5_Valor As Double,
                    Percentagem7_5_Texto As String,
                    ListaDisciplinas As List(Of String)
                    ) As Stream

        Dim msTMP As Stream = Nothing
        Dim Session = SessionHelper.GetFromSession()
        Dim AppH As ApplicationHelper = ApplicationHelper.GetFromApplication()

        Dim MinutosTempoLectivo As Double = 0
        ' The minutes per lesson period for the session's school year are passed on to each
        ' subject's total-periods calculation.
        MinutosTempoLectivo = AppH.Config_profissional.GetValorFormulaParaMinutosTempoLectivo(Session.AnoLectivoProfissional.AnoLectivoInteiro)

        Dim _Rel As ReportDocument = Nothing
        ' Picks the layout that matches the time mode. The mode is read from config again here
        ' rather than passed in.
        If Not AppH.Config_profissional.SumariosPorHoraInicioFim Then
            _Rel = New P071_Mapa_Faltas_MedidasCorrectivas
        Else
            _Rel = New P071_MapaFaltasMedidasCorrectivasSemTempo
        End If

        ' The report document is disposed once it has been exported.
        Using _Rel
            With _Rel
                .PrintOptions.PaperSize = CrystalDecisions.Shared.PaperSize.PaperA3
                .PrintOptions.PaperOrientation = PaperOrientation.Landscape
                Dim _logot = AppH.Escola_Profissional.LogotiposRelatoriosDataTable
                ' 20952 - COC Mapa de Faltas Medidas Correctivas 
                If Vars.SingularCases.IsIPTL(AppH.Escola.NIF) Then
                    RedimensionaPictureBoxsSubReports(_Rel)
                    ' For schools matching that check, the picture boxes are resized and the
                    ' resized logo table replaces the default one used by both subreports.
                    _logot = RedimensionaLogosSubReportsProfissional(_Rel, AppH.Escola_Profissional.LogotiposRelatoriosDataTable, DefaultPictureBoxHeight, DefaultPictureBoxWidth, DefaultPictureBoxHeightPOPH, DefaultPictureBoxWidthPOPH)
                End If
                ' The main table gets the absence rows. Subreports 0 and 1 both get the logo
                ' table.
                .Database.Tables(0).SetDataSource(DT)

                .Subreports(0).Database.Tables(0).SetDataSource(_logot)
                .Subreports(1).Database.Tables(0).SetDataSource(_logot)

                ' Formula text is wrapped in single quotes so the report reads it as a string
                ' literal. Free text goes through FazTexto first, while AnoInicioFim is inserted
                ' as it is.
                .Subreports(0).DataDefinition.FormulaFields("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(AppH.Escola_Profissional.NomeImpressao) & "'"
                .Subreports(0).DataDefinition.FormulaFields("NomeCurso").Text = "'" & UtilsProfissional.FazTexto(NomeCurso) & "'"
                .Subreports(0).DataDefinition.FormulaFields("AnoInicioFim").Text = "'" & AnoInicioFim & "'"

                .DataDefinition.FormulaFields("NomeTurma").Text = "'" & UtilsProfissional.FazTexto(NomeTurma) & "'"
                .DataDefinition.FormulaFields("AnoLectivo").Text = "'" & Session.AnoLectivoProfissional.AnoLectivoTexto & "'"
                .DataDefinition.FormulaFields("DataDeXaY").Text = "'de " & DataDe.ToShortDateString & " até " & DataAte.ToShortDateString & "'"

                .DataDefinition.FormulaFields("TituloFI").Text = "'" & Percentagem7_5_Texto & "'"

                ' The layout has exactly 15 subject slots, Disc1 to Disc15, filled in list order.
                ' Placeholder entries produce blank names.
                For CT As Integer = 0 To 14
                    Dim s = Split(ListaDisciplinas(CT), "#")
                    .DataDefinition.FormulaFields("Disc" & CT + 1 & "").Text = "'" & UtilsProfissional.FazTexto(s(1)) & "'"

                    ' The total periods for each subject come from the class, the subject fields
                    ' at positions 0 and 2, and the lesson-time settings. For a "0##0" placeholder
                    ' both ids convert to 0.
                    Dim TotalTemposDisciplina As Double = ServicoCurso.DaTotalTemposDisciplinaTurma(_IDTurma,
                            CInt(s(0)),
                            CInt(s(2)),
                            AppH.Config_profissional.ValorFormulaParaMinutosTempoLetivo,
                            AppH.Config_profissional.ConfigTotalFaltasPorAnoLectivo,
                            AppH.Escola.ID,
                            MinutosTempoLectivo,
                            AppH.Config_profissional.SumariosPorHoraInicioFim)

                    ' A decimal comma from CStr becomes a point, so a total of 37,5 is written as
                    ' '37.5'.
                    .DataDefinition.FormulaFields("TTempos_" & CT + 1 & "").Text = "'" & Replace(CStr(TotalTemposDisciplina), ",", ".") & "'"

                    ' The 10% threshold is rounded up. For example, 45 periods gives 4.5, which
                    ' becomes 5.
                    Dim _10PorcentoFJFI = CInt(Math.Ceiling(TotalTemposDisciplina * 0.1))
                    .DataDefinition.FormulaFields("10PorcentoFJFI_" & CT + 1 & "").Text = "'" & _10PorcentoFJFI & "'"

                    ' The user's percentage value is applied the same way. For example, 0.05 of 45
                    ' periods gives 2.25, which rounds up to 3.
                    Dim _7_5_FI = CInt(Math.Ceiling(TotalTemposDisciplina * Percentagem7_5_Valor))
                    .DataDefinition.FormulaFields("7PorcentoFI_" & CT + 1 & "").Text = "'" & _7_5_FI & "'"
                Next

                .Subreports(1).DataDefinition.FormulaFields("NomeMod").Text = "'Mod. P071'"
                .Subreports(1).DataDefinition.FormulaFields("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(AppH.Config_profissional.LicenciadoNosRelatorios) & "'"
                .Subreports(1).DataDefinition.FormulaFields("Empresa").Text = "'" & UtilsProfissional.FazTexto(AppH.Config_profissional.NomeEmpresaNosRelatorios) & "'"
                ' This formula is not quoted, so the Boolean becomes the bare text True or False.
                .Subreports(1).DataDefinition.FormulaFields("MostraLicenciamento").Text = AppH.Config_profissional.MostraLicencaNosRelatorios & ""

                If GravarFicheiro Then
                    If Word = True Then
                        msTMP = .ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                    Else
                        msTMP = .ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                    End If
                Else
                    If Word = True Then
                        _pdf = .ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows).ToByteArray
                        If _send Then SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.doc", DownloadContentType.Word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".doc", DownloadContentType.Word))
                    Else
                        ' The PDF export format comes from the content type through
                        ' ToCrystalFormat, so the format and the download type stay paired.
                        _pdf = .ExportToStream(DownloadContentType.Pdf.ToCrystalFormat).ToByteArray
                        If _send Then SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.pdf", DownloadContentType.Pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".pdf", DownloadContentType.Pdf))
                    End If
                End If

            End With
        End Using


        Return msTMP
    End Function

End Class
