' Builds an absences map with corrective-measure thresholds for a professional-course class,
' exposed as a report button. Print checks that a class is chosen in the session and opens a
' date-range dialog, which calls back ImprimeMapa071b with the user's choices. That method gathers
' the class's disciplines, fetches the absence table and hands it to Imprime, which fills a
' Crystal Reports template with twelve discipline columns. With more than twelve disciplines the
' data is split into two reports that are merged into one PDF or zipped as Word files. The output
' is kept in _pdf and either sent as a download or published on the bus, depending on _send.
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarProfissionalDAL.DAL
Imports InovarServices.CrystalReportsExtensions
Imports i9.Services

Public Class P071b
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses the delivery route: True sends the file as a download, False publishes it on the bus
    ''' instead. Only Print(send) sets it to False, and it puts it back to True straight after.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes of the last report produced (PDF, Word, or a zip of Word files), read back
    ''' through the PDF property.
    ''' </summary>
    Private _pdf As Byte()

    Dim ServicoTurma As New TurmaService
    Dim ServicoImpressoes As New ImpressoesService
    Dim ServicoCurso As New CursoService

    ''' <summary>
    ''' The visible button text comes from EscolaService, given the menu name, with the button code
    ''' as the fallback arguments; Print is registered as the click action.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P071b"
        Me.ButtonText = New EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        Me.ButtonToolTip = "Mapa de Faltas - Medidas Corretivas"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Used when the report is produced programmatically: the flag only lasts for this one call, so
    ''' later button clicks go back to downloading.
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
    ''' Every ReportDataNeeded value is mapped to False, so this report asks its caller for no extra
    ''' data.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                Dim key As ReportDataNeeded = CType(val, ReportDataNeeded)
                dic.Item(key) = False
            Next
            Return dic
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {InovarServices.EnsinoBasico.NivelEnsino.Profissional}
        End Get
    End Property

    ''' <summary>
    ''' Holds whatever the most recent generation left; before any print it is Nothing.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Runs on button click and, through the dialog, triggers ImprimeMapa071b; nothing is printed
    ''' here directly.
    ''' </summary>
    Private Sub Print()
        ' The class comes from the session's report selection; zero means none was chosen, so the
        ' user is warned and no dialog opens.
        If SessionHelper.GetFromSession().Report.FK_Turma = 0 Then
            MyMsg.W("Não indicou a Turma.", "Impressões")
            Exit Sub
        End If

        Dim sessao = SessionHelper.GetFromSession()

        Dim frm As New JEscolherDadosP071
        With frm
            ' The date limits span one school year from 1 September to 31 August. Because + binds
            ' tighter than &, a school year of 2023 gives the end date "31-08-2024".
            .Data_Minima = Utils.CDateMinha("01-09-" & sessao.AnoLectivoProfissional.AnoLectivoInteiro)
            .Data_Maxima = Utils.CDateMinha("31-08-" & sessao.AnoLectivoProfissional.AnoLectivoInteiro + 1)
            ' The dialog calls this back with the chosen dates, the percentage, the Word flag and
            ' the ordering options.
            .PodeImprimir = AddressOf ImprimeMapa071b
            .PopulateForm()
            .ShowDialog()
        End With

    End Sub

    ''' <summary>
    ''' PercFJNumero is used in Imprime as a fraction of the total lessons, and PercFJTexto becomes
    ''' the column title. apenasAlunoTurmaCorrenteAnoLetivo limits both the disciplines and the
    ''' absence data to the current class.
    ''' </summary>
    Private Sub ImprimeMapa071b(DataDe As Date, DataAte As Date, PercFJNumero As Decimal, PercFJTexto As String, Word As Boolean, NumeroOrdemTurma As Boolean, apenasAlunoTurmaCorrenteAnoLetivo As Boolean)
        Dim DT As New DataTable
        Dim listaStreams As New List(Of System.IO.Stream)

        Dim sessao = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()

        Me.Cursor = Cursors.WaitCursor
        Dim ID As Integer = sessao.Report.FK_Turma
        Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(ID, app.Config_profissional.AnoCurricular123)

        Dim ConsideraHoraInicioFim As Boolean = app.Config_profissional.SumariosPorHoraInicioFim

        Dim ListaTurmasAnosAnteriores As New List(Of Integer)
        Dim ListaTurmasApresentarDisciplinas As New List(Of Integer)

        ' ListaTurmasAnosAnteriores feeds the absence query, and ListaTurmasApresentarDisciplinas
        ' decides which years' disciplines become columns.
        If apenasAlunoTurmaCorrenteAnoLetivo Then
            ListaTurmasApresentarDisciplinas.Add(ID)
            ListaTurmasAnosAnteriores.Add(ID)
        Else
            'Ir buscar as disciplinas do ano da turma e dos anos anteriores ao corrente
            ListaTurmasAnosAnteriores = ServicoTurma.DaLista3TurmasCurso(ID, app.Escola.ID)
            ' The class year decides how many of the three course classes contribute disciplines:
            ' year 10 uses the first, 11 the first two, 12 all three. Any other year adds none,
            ' which leaves only padding columns.
            Select Case ServicoTurma.DaAnoDaTurmas(ID)
                Case 10
                    ListaTurmasApresentarDisciplinas.Add(ListaTurmasAnosAnteriores(0))
                Case 11
                    ListaTurmasApresentarDisciplinas.Add(ListaTurmasAnosAnteriores(0))
                    ListaTurmasApresentarDisciplinas.Add(ListaTurmasAnosAnteriores(1))
                Case 12
                    ListaTurmasApresentarDisciplinas.Add(ListaTurmasAnosAnteriores(0))
                    ListaTurmasApresentarDisciplinas.Add(ListaTurmasAnosAnteriores(1))
                    ListaTurmasApresentarDisciplinas.Add(ListaTurmasAnosAnteriores(2))
            End Select
        End If

        ' Each discipline entry is reduced to fields 0, 1 and 4 of the "#"-separated string.
        ' Imprime reads them back as id, name and third key, in that order.
        Dim ListaTotalDisc As New List(Of String)
        Dim ListaTotalDiscTurma As List(Of String) = ServicoTurma.DaListaDisciplinasTurma3Anos(ListaTurmasApresentarDisciplinas, True)
        Dim NumDisciplinas As Integer
        For n As Integer = 0 To ListaTotalDiscTurma.Count - 1
            ' Each entry must carry at least five "#"-separated fields, or the index 4 access
            ' throws.
            Dim Splitada() As String = Split(ListaTotalDiscTurma(n), "#")
            ListaTotalDisc.Add(Splitada(0) & "#" & Splitada(1) & "#" & Splitada(4))
        Next

        NumDisciplinas = ListaTotalDisc.Count

        ' Pads the list to 21 entries so Imprime can always read indexes 0 to 11. For example, 5
        ' disciplines get 16 entries of "0##0", which splits into id "0", an empty name and "0".
        ' Lists with 21 or more entries are left as they are.
        For n As Integer = ListaTotalDisc.Count To 20
            ListaTotalDisc.Add("0##0")
        Next

        ' ToShortDateString followed by CDate strips the time part, so the query compares whole
        ' days.
        DT = ServicoImpressoes.ImprimirMapa071b(app.Escola.ID, ListaTotalDisc, ID, CDate(DataDe.ToShortDateString), CDate(DataAte.ToShortDateString), ListaTurmasAnosAnteriores, ConsideraHoraInicioFim, False)

        ' An empty result ends the run without producing a file, and the cursor is reset first
        ' because the method exits early.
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

        Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(ID)

        ' NumDisciplinas counts real disciplines only, before padding; twelve fits a single page
        ' and is printed and delivered inside Imprime.
        If NumDisciplinas <= 12 Then
            Imprime(DT, ListaTotalDisc, NomeCurso, NomeTurma, ID, DataDe, DataAte, PercFJNumero, PercFJTexto, Word, False)
        Else
            ' The copy is taken before the totals are zeroed, so the second report keeps the real
            ' T_* totals.
            Dim DT2 As DataTable = DT.Copy()
            Dim ListaTotalDisc2 As List(Of String) = UiExtensions.Clone(ListaTotalDisc)
            ' Zeroing the totals on the first page means the combined figures are only shown once,
            ' on the second report.
            For Each R As DataRow In DT.Rows
                'Coloca Faltas a zero
                R("T_FI") = 0
                R("T_FJ") = 0
                R("T_MC") = 0
                R("T_MR") = 0
                R("T_FT") = 0
            Next
            DT.AcceptChanges()
            ' Drops the first twelve discipline column groups and their list entries, so
            ' discipline 13 becomes the first entry of ListaTotalDisc2.
            For n As Integer = 1 To 12
                DT2.Columns.Remove("FI_" & n)
                DT2.Columns.Remove("FJ_" & n)
                DT2.Columns.Remove("MC_" & n)
                DT2.Columns.Remove("MR_" & n)
                DT2.Columns.Remove("FT_" & n)
                DT2.AcceptChanges()
                ListaTotalDisc2.RemoveAt(0)
            Next

            ' Pads again after removing twelve entries. For example, with 15 disciplines the list
            ' has 9 entries here (3 real plus 6 padding) and ends with 21.
            For n As Integer = ListaTotalDisc2.Count To 20
                ListaTotalDisc2.Add("0##0")
            Next

            ' Renames columns 13 to 24 to 1 to 12 so the same template fields bind to the second
            ' block. The table must contain FI_13 to FT_24, or the lookup fails.
            For n As Integer = 13 To 24
                DT2.Columns("FI_" & n).ColumnName = "FI_" & n - 12
                DT2.Columns("FJ_" & n).ColumnName = "FJ_" & n - 12
                DT2.Columns("MC_" & n).ColumnName = "MC_" & n - 12
                DT2.Columns("MR_" & n).ColumnName = "MR_" & n - 12
                DT2.Columns("FT_" & n).ColumnName = "FT_" & n - 12
                DT2.AcceptChanges()
            Next

            ' GravarFicheiro True makes Imprime return the exported stream instead of delivering
            ' it, so both pages can be combined here.
            Dim stream As System.IO.Stream
            stream = Imprime(DT, ListaTotalDisc, NomeCurso, NomeTurma, ID, DataDe, DataAte, PercFJNumero, PercFJTexto, Word, True)
            If Not stream Is Nothing Then
                listaStreams.Add(stream)
            End If
            stream = Imprime(DT2, ListaTotalDisc2, NomeCurso, NomeTurma, ID, DataDe, DataAte, PercFJNumero, PercFJTexto, Word, True)
            If Not stream Is Nothing Then
                listaStreams.Add(stream)
            End If

            ' Nothing is delivered if both exports returned Nothing.
            If listaStreams.Count <> 0 Then
                ' Word output cannot be merged, so the documents are zipped, each as .doc; PDF
                ' output is joined into a single file.
                If Word Then
                    _pdf = Zip.CompressStreamsToByteArray(listaStreams, ".doc")
                    If _send Then Me.SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.zip", DownloadContentType.word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".zip", DownloadContentType.word))
                Else
                    _pdf = Utils.JuntarVariosPDFsNumSo(Me, listaStreams, False)
                    If _send Then Me.SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.pdf", DownloadContentType.pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".pdf", DownloadContentType.pdf))
                End If
            End If
        End If

        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' With GravarFicheiro False the report is delivered here and Nothing is returned; with True
    ''' the exported stream is returned and the caller delivers it. Only the first 12 entries of
    ''' ListaDisciplinas are read, so the list must hold at least 12.
    ''' </summary>
    Private Function Imprime(DT As DataTable, ListaDisciplinas As List(Of String), NomeCurso As String, NomeTurma As String, IDTurma As Integer, DataDe As Date, DataAte As Date, PercFJNumero As Decimal, PercFJTexto As String, Word As Boolean, GravarFicheiro As Boolean) As System.IO.Stream
        Dim stream As System.IO.Stream = Nothing
        Dim sessao = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()

        Dim TituloFI As String = PercFJTexto
        Dim numero10PorcentoFJEFI As Decimal = PercFJNumero

        ' margemErro is looked up by the session's school year and stays 0 when that year has no
        ' configured value.
        Dim margemErro As Double = 0
        If app.Config_profissional.ValorFormulaParaMinutosTempoLetivo.ContainsKey(sessao.AnoLectivoProfissional.AnoLectivoInteiro) Then
            margemErro = app.Config_profissional.ValorFormulaParaMinutosTempoLetivo(SessionHelper.GetFromSession.AnoLectivoProfissional.AnoLectivoInteiro)
        End If

        Dim RelDoc As CrystalDecisions.CrystalReports.Engine.ReportDocument
        RelDoc = Nothing

        ' The template depends on whether summaries are recorded by start and end time, the same
        ' setting passed to the absence query.
        If Not app.Config_profissional.SumariosPorHoraInicioFim Then
            RelDoc = New P071b_Mapa_Faltas_MedidasCorrectivas
        Else
            RelDoc = New P071b_MapaFaltasMedidasCorrectivasSemTempo
        End If

        ' Using disposes the report document after export; the formula values below are Crystal
        ' string literals, hence the surrounding single quotes.
        Using RelDoc
            RelDoc.PrintOptions.PaperSize = CrystalDecisions.Shared.PaperSize.PaperA3
            RelDoc.PrintOptions.PaperOrientation = CrystalDecisions.Shared.PaperOrientation.Landscape

            RedimensionaPictureBoxsSubReports(RelDoc)
            Dim LogoTiposDT = RedimensionaLogosSubReportsProfissional(RelDoc, app.Escola_Profissional.LogotiposRelatoriosDataTable, DefaultPictureBoxHeight, DefaultPictureBoxWidth, DefaultPictureBoxHeightPOPH, DefaultPictureBoxWidthPOPH)

            RelDoc.Database.Tables(0).SetDataSource(DT)
            RelDoc.Subreports(0).Database.Tables(0).SetDataSource(LogoTiposDT)
            RelDoc.Subreports(1).Database.Tables(0).SetDataSource(LogoTiposDT)

            RelDoc.Subreports(0).DataDefinition.FormulaFields.Item("NomeEscola").Text = "'" & UtilsProfissional.FazTexto(app.Escola_Profissional.NomeImpressao) & "'"
            ' Single quotes in the course and class names are doubled so they stay inside the
            ' formula's quoted string.
            RelDoc.Subreports(0).DataDefinition.FormulaFields.Item("NomeCurso").Text = "'" & Replace(NomeCurso, "'", "''") & "'"
            RelDoc.Subreports(0).DataDefinition.FormulaFields.Item("AnoInicioFim").Text = "'" & ServicoTurma.DaAnoInicioFimCurso(IDTurma) & "'"

            RelDoc.DataDefinition.FormulaFields.Item("NomeTurma").Text = "'" & Replace(NomeTurma, "'", "''") & "'"
            RelDoc.DataDefinition.FormulaFields.Item("AnoLectivo").Text = "'" & sessao.AnoLectivoProfissional.AnoLectivoTexto & "'"
            RelDoc.DataDefinition.FormulaFields.Item("DataDeXaY").Text = "'de " & DataDe.ToShortDateString & " até " & DataAte.ToShortDateString & "'"

            RelDoc.DataDefinition.FormulaFields.Item("TituloFI").Text = "'" & TituloFI & "'"

            For n As Integer = 0 To 11
                Dim Splitada() As String = Split(ListaDisciplinas(n), "#")
                ' Padding entries have an empty name, so their column headers print blank.
                RelDoc.DataDefinition.FormulaFields.Item("Disc" & (n + 1) & "").Text = "'" & Splitada(1) & "'"
                Dim TTempos As Double = ServicoCurso.DaTotalTemposDisciplinaTurma(IDTurma, Splitada(0), Splitada(2), app.Config_profissional.ValorFormulaParaMinutosTempoLetivo, app.Config_profissional.ConfigTotalFaltasPorAnoLectivo, app.Escola.ID, margemErro, app.Config_profissional.SumariosPorHoraInicioFim)
                ' TTempos is turned into text using the current culture, and commas are replaced
                ' with dots so a decimal such as 32,5 reaches the formula as 32.5.
                RelDoc.DataDefinition.FormulaFields.Item("TTempos_" & (n + 1) & "").Text = "'" & Replace(TTempos, ",", ".") & "'"
                ' The 10% limit is rounded up: 33 lessons give 3.3, shown as 4.
                Dim Disc_10PorcentoFJEFI As Integer = Math.Ceiling(TTempos * 0.1)
                RelDoc.DataDefinition.FormulaFields.Item("10PorcentoFJFI_" & (n + 1) & "").Text = "'" & Disc_10PorcentoFJEFI & "'"

                ' Despite the name, this limit uses the fraction chosen in the dialog. For
                ' example, 0.07 with 33 lessons gives 2.31, rounded up to 3.
                Dim Disc_7PorcentoFI As Integer = Math.Ceiling(TTempos * Convert.ToDouble(numero10PorcentoFJEFI))
                RelDoc.DataDefinition.FormulaFields.Item("7PorcentoFI_" & (n + 1) & "").Text = "'" & Disc_7PorcentoFI & "'"
            Next

            RelDoc.Subreports(1).DataDefinition.FormulaFields.Item("NomeMod").Text = "'Mod. P071b'"
            RelDoc.Subreports(1).DataDefinition.FormulaFields.Item("EscolaLicenciada").Text = "'" & UtilsProfissional.FazTexto(app.Config_profissional.LicenciadoNosRelatorios) & "'"
            RelDoc.Subreports(1).DataDefinition.FormulaFields.Item("Empresa").Text = "'" & app.Config_profissional.NomeEmpresaNosRelatorios & "'"
            RelDoc.Subreports(1).DataDefinition.FormulaFields.Item("MostraLicenciamento").Text = app.Config_profissional.MostraLicencaNosRelatorios & ""

            ' In file mode _pdf is not touched; the merged or zipped result is stored by
            ' ImprimeMapa071b.
            If GravarFicheiro Then
                If Word Then
                    stream = RelDoc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                Else
                    stream = RelDoc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
                End If
            Else
                ' Single-report delivery: _pdf is overwritten, then the file is sent or published
                ' according to _send.
                If Word Then
                    _pdf = RelDoc.ExportToStream(CrystalDecisions.Shared.ExportFormatType.WordForWindows).ToByteArray
                    If _send Then Me.SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.doc", DownloadContentType.word) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".doc", DownloadContentType.word))
                Else
                    _pdf = RelDoc.ExportToStream(DownloadContentType.pdf.ToCrystalFormat).ToByteArray
                    If _send Then Me.SendFile(_pdf, "Mapa_Faltas_Medidas_Correctivas.pdf", DownloadContentType.pdf) Else Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, "Mapa_Faltas_Medidas_Correctivas", ".pdf", DownloadContentType.pdf))
                End If
            End If
        End Using

        ' Holds Nothing unless GravarFicheiro was True.
        Return stream
    End Function
End Class
