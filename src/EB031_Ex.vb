' Builds a final class grade sheet for each selected class and publishes all its pages as one
' document. Disciplines are split into pages of at most 16 columns, and each page uses either an
' exam-grade layout or an absences layout. Clicking the button runs Print, which chooses the
' pre-print options and opens the PrePrint dialog with Imprime as the callback. Imprime hands each
' class to ImprimeMapa031, which pops discipline batches and passes each one to a page builder.
' When statistics are requested, each page builder calls DaDTNiveis, which refills four list
' fields that the builder reads right after the call. Imprime then publishes everything into _pdf.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Extensions
Imports Telerik.Reporting
Imports Relatorios.Alunos

Public Class EB031_Ex
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "IReportButton"

    ''' <summary>
    ''' Holds the bytes from the last Imprime run and is Nothing until a print has completed.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report is offered for first cycle, third cycle and secondary classes.
            Return New NivelEnsino() {NivelEnsino.PrimeiroCiclo, NivelEnsino.Secundario, NivelEnsino.TerceiroCiclo}
        End Get
    End Property

    ''' <summary>
    ''' Stores the send flag before running the same flow as a button click. The flag keeps this
    ''' value for later clicks as well, because the click handler never resets it.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Builds a new dictionary on each read: every ReportDataNeeded value starts as False, and only
    ''' Turma and Turmas are switched to True.
    ''' </summary>
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each o As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(o) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Turmas) = True
            Return d
        End Get
    End Property

    ''' <summary>
    ''' Read by Imprime when publishing. It is True until Print(send) overwrites it.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

#End Region

    Public Sub New()
        ' The click handler is the parameterless Print, so a click reuses whatever _send currently
        ' holds.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB031Ex")
        ButtonToolTip = "Pauta Final"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Per-discipline statistics filled by DaDTNiveis, where index i-1 belongs to column Disc{i} of
    ''' the current page. They are replaced on every call, so they only describe the page being
    ''' built.
    ''' </summary>
    Dim _lNeg As List(Of Int32)
    Dim _lPos As List(Of Int32)
    Dim _lPercNeg As List(Of String)
    Dim _lPercPos As List(Of String)

    Private Sub Print()
        Dim cache = SessionHelper.GetFromSession()
        ' Adds the currently selected class to the Turmas collection before the check, so a
        ' single-class selection also counts.
        cache.Report.TurmasAdd(cache.Report.FK_Turma, "")

        If cache.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)

            Exit Sub
        End If


        ' Gets the teaching levels of every selected class and keeps the ones flagged as first
        ' cycle. If any are found, the option to restrict output to level-4 students is offered.
        Dim res = New TurmaServiceNovoLayout().VerificaAnoTurmaPelasTurmas(cache.Report.Turmas.Keys).Values
        Dim res2 = res.Where(Function(x) x(NivelEnsino.PrimeiroCiclo))

        Dim listOptions As New List(Of PrePrint.Opcao)

        listOptions.AddRange({PrePrint.Opcao.Faltas_NotaExame,
                             PrePrint.Opcao.Estatistica,
                             PrePrint.Opcao.Trancado,
                             PrePrint.Opcao.PDF_DOC_Excel,
                             PrePrint.Opcao.FormatoNomeAluno})

        If res2.Count <> 0 Then
            listOptions.Add(PrePrint.Opcao.Alunos4Nivel)
        End If

        ' Nothing is printed here; Imprime runs only when the dialog returns the chosen options.
        PrePrint.Open(AddressOf Imprime, listOptions.ToArray())

    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim cache = SessionHelper.GetFromSession()
        If cache.Report.Turmas.Count > 0 Then
            ' Every class adds its pages to the same document in turn.
            For Each turma In cache.Report.Turmas
                ImprimeMapa031(turma.Key, data.Estatistica, data.Formato, data.Trancado, data.NotaExame_ClassificacaoFinal, data.Alunos4Nivel, data.FormatoNomeAluno, data.ColunaPF, data.ExcelComRodape)
            Next turma
        End If

        ' Publishes once after all classes, using the short report name and the format and
        ' extension chosen in the dialog, and keeps the result for the PDF property.
        _pdf = PublishWithFileName(_send, data.Formato, data.Extensao, NomeReduzidoRelatorio, False)
    End Sub

    Private Sub ImprimeMapa031(ByVal pkTurma As Int32,
                               ByVal estatistica As Boolean,
                               ByVal tipo As InovarMais.Core.Shared.DownloadContentType,
                               ByVal trancado As Boolean,
                               ByVal notaexame As Boolean,
                               ByVal apenas4nivel As Boolean,
                               ByVal formatoNome As FormatoNomeAluno,
                               ByVal textoPFColuna As Boolean,
                               ByVal excelComRodape As Boolean)


        ' The disciplines go onto a stack so that each Pop below takes the next batch for one
        ' page.
        Dim lDisciplinas = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True).ToStack()
        For Each disciplina In lDisciplinas
            ' Abbreviations are cleaned here because they become the column headers of the sheet.
            disciplina.Abreviatura = UtilService.RemoveEspacosDisciplina(disciplina.Abreviatura)
        Next

        Dim maxNumDisciplinasPorPagina As Int32

        Dim numDisciplinas As Int32

        ' The notaexame option selects the exam layout; otherwise the absences layout is used.
        ' Both layouts allow 16 disciplines per page.
        If notaexame Then
            maxNumDisciplinasPorPagina = 16
            numDisciplinas = lDisciplinas.Count
            ' Runs Ceiling(numDisciplinas / 16) times, so 20 disciplines give 2 pages and a class
            ' with no disciplines gives none.
            For i = 1 To Math.Ceiling(numDisciplinas / maxNumDisciplinasPorPagina)
                ImprimeMapa031NotaExame(
                    lDisciplinas.Pop(maxNumDisciplinasPorPagina), pkTurma, estatistica,
                    tipo, trancado, apenas4nivel, formatoNome, textoPFColuna,
                    excelComRodape)
            Next
        Else
            maxNumDisciplinasPorPagina = 16
            numDisciplinas = lDisciplinas.Count
            For i = 1 To Math.Ceiling(numDisciplinas / maxNumDisciplinasPorPagina)
                ImprimeMapa031Faltas(
                    lDisciplinas.Pop(maxNumDisciplinasPorPagina), pkTurma, estatistica,
                    tipo, trancado, apenas4nivel, formatoNome, excelComRodape)
            Next
        End If

    End Sub

    Private Sub ImprimeMapa031NotaExame(ByVal lDisciplinas As IEnumerable(Of DTODisciplinasTurma),
                                        ByVal pkTurma As Int32,
                                        ByVal comEstatistica As Boolean,
                                        ByVal tipo As InovarMais.Core.Shared.DownloadContentType,
                                        ByVal trancado As Boolean,
                                        ByVal apenas4nivel As Boolean,
                                        ByVal formatoNome As FormatoNomeAluno,
                                        ByVal textoPFColuna As Boolean,
                                        ByVal excelComRodape As Boolean)

        Dim app = ApplicationHelper.GetFromApplication()
        Dim cache = SessionHelper.GetFromSession()

        'Recupera os dados
        Dim dt = New ImpressoesService().ImprimirMapa031ExNotasExames(pkTurma,
                                                                      lDisciplinas,
                                                                      app.Config.NumPautaTurmaProcesso,
                                                                      cache.AnoLectivo.Inteiro,
                                                                      app.Config.OrdenarPautaAlfabeticamente,
                                                                      trancado,
                                                                      app.Escola.Acores,
                                                                      apenas4nivel,
                                                                      formatoNome,
                                                                      UtilsNewLayout.DaListaDatasPeriodos())

        ' A batch with no student rows produces no page.
        If dt.Rows.Count = 0 Then Return

        'Preenche os dados para o report
        Dim escolaService As New GLOBAL_.EscolaService
        Dim turmaService As New TurmaService

        Dim uService As New GLOBAL_.UtilService
        Dim turmaServiceNovoLayout = New TurmaServiceNovoLayout

        ' The legend lists the period grade, the final grade, either the final test or the exam
        ' label depending on textoPFColuna, and then the grade legend from the data.
        Dim lLegenda As New List(Of String) From
        {
            "N - Nota do período",
            "CF - Classificação final"
        }

        If textoPFColuna Then
            lLegenda.Add("PF - Prova final")
        Else
            lLegenda.Add("Ex - Nota do exame")
        End If

        ' The grade legend and the alíneas text are read from the first row only.
        lLegenda.Add(dt.Rows(0)("LegendaNotas"))

        Dim txtAlineas As String = dt.Rows(0)("Alineas")

        ' Only the third entry of the class observation list is used on this sheet.
        Dim txtObs As String = turmaServiceNovoLayout.DaListaObservacoesTurma(pkTurma)(2)

        Dim footer As DTOReport.FooterDataPautaFrequencia = New DTOReport().GetFooterDataPautaFrequencia(pkTurma)

        ' The page title uses the name of period 3, in semester form or normal form as the helper
        ' decides.
        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(pkTurma, 3)

        ' The True flag marks the exam layout, whereas the absences builder passes False. The exam
        ' column is labelled PF or Ex, and "--" is passed when the trancado option is on.
        Dim rFactory As New EB031_EX_PautaFinal(
            NomeReduzidoRelatorio,
            cache.AnoLectivo.Texto,
            turmaService.DaNomeAnoTurma(pkTurma),
            escolaService.DaNomeEscolaPelaTurma(pkTurma),
            nomePeriodo,
            turmaService.DaDesignacaoTurma(pkTurma),
            String.Join("; ", lLegenda),
            footer.TituloSecretario,
            footer.Secretario,
            footer.DT,
            footer.TituloDocente,
            footer.NomeOrgaoGestao,
            footer.OrgaoGestao,
            comEstatistica, True,
            footer.EscondeData, footer.EscondeDiretor, footer.EscondeDT, footer.EscondeSecretario,
            If(textoPFColuna, "PF", "Ex"),
            If(trancado, "--", ""), txtAlineas, txtObs, footer.MostraLogoFSE)

        Dim HeaderDictionary = New Dictionary(Of String, Object)
        Dim FooterDictionary = New Dictionary(Of String, Object)

        ' Header keys are numbered from 1 on every page (Disc1doCabecalho, Disc2doCabecalho, …),
        ' so the first discipline of any batch fills the first column.
        For i = 1 To lDisciplinas.Count()
            HeaderDictionary("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
        Next

        If comEstatistica Then
            ' DaDTNiveis must run before the loop below, because it rebuilds _lNeg, _lPos,
            ' _lPercNeg and _lPercPos for exactly these disciplines.
            Dim dtNiveis As DataTable = DaDTNiveis(dt, lDisciplinas.Count())

            rFactory.AddSubNivelSource(dtNiveis)

            For i = 1 To lDisciplinas.Count()

                ' Each discipline gets four footer values: the negative count, the positive count,
                ' and the two percentages.
                FooterDictionary("TN_Disc" & CType(i, String)) = CType(_lNeg(i - 1), String)
                FooterDictionary("TP_Disc" & CType(i, String)) = CType(_lPos(i - 1), String)
                FooterDictionary("PN_Disc" & CType(i, String)) = _lPercNeg(i - 1)
                FooterDictionary("PP_Disc" & CType(i, String)) = _lPercPos(i - 1)

            Next
        End If

        Dim uSerivce2 As New GLOBAL_.UtilService
        Dim FormulasRow As New EB031_EX_PautaFinal.Formula.Nota
        Dim FormulasFooter As New EB031_EX_PautaFinal.Formula.Percentagem


        ' The header dictionary is applied to the row formula object and the footer dictionary to
        ' the percentage formula object.
        uSerivce2.SetValuesOfDictionaryTo(HeaderDictionary, FormulasRow)

        uSerivce2.SetValuesOfDictionaryTo(FooterDictionary, FormulasFooter)

        ' Data, footer row and header are all set before SetToReport, and only then is the page
        ' added to the document.
        rFactory.AddSource(dt)

        rFactory.AddSubRow(FormulasFooter)
        rFactory.SetCabecalhoDaTabela(FormulasRow)
        rFactory.SetToReport()


        AddPage(rFactory, tipo, excelComRodape)
    End Sub

    Private Sub ImprimeMapa031Faltas(ByVal lDisciplinas As IEnumerable(Of DTODisciplinasTurma),
                           ByVal pkTurma As Int32,
                           ByVal comEstatistica As Boolean,
                           ByVal tipo As InovarMais.Core.Shared.DownloadContentType,
                           ByVal trancado As Boolean,
                           ByVal apenas4nivel As Boolean,
                           ByVal formatoNome As FormatoNomeAluno,
                           ByVal excelComRodape As Boolean)

        Dim app = ApplicationHelper.GetFromApplication()
        Dim cache = SessionHelper.GetFromSession()

        ' The absences layout needs the dates of period 3, and the same call also supplies the
        ' period description used in the title.
        Dim obj As Impressao.DadosPeriodoParaPautas = Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, 3, UtilsNewLayout.DaListaDatasPeriodos(), app.Config.TotalAulasFaltasPorPeriodo)
        Dim nomePeriodo As String = obj.DescricaoPeriodo

        'Recupera os dados
        Dim dt = New ImpressoesService().ImprimirMapa031ExFaltas(pkTurma,
                                                                 obj.DataInicioPeriodo, obj.DataInicio,
                                                                 obj.DataTermo, lDisciplinas,
                                                                 app.Config.NumPautaTurmaProcesso,
                                                                 cache.AnoLectivo.Inteiro,
                                                                 app.Config.OrdenarPautaAlfabeticamente,
                                                                 trancado,
                                                                 app.Escola.Acores,
                                                                 apenas4nivel,
                                                                 formatoNome)
        If dt.Rows.Count = 0 Then Return

        'Preenche os dados para o report
        Dim escolaService As New GLOBAL_.EscolaService
        Dim turmaService As New TurmaService

        Dim uService As New GLOBAL_.UtilService
        Dim turmaServiceNovoLayout = New TurmaServiceNovoLayout

        ' The absence legend always starts with FJ, FI and CF, followed by the grade legend from
        ' the first data row.
        Dim legendaNotas As String = "FJ » Faltas Justificadas; FI » Faltas Injustificadas; CF » Classificação Final; " &
            dt.Rows(0)("LegendaNotas")
        Dim txtAlineas As String = dt.Rows(0)("Alineas")

        Dim txtObs As String = turmaServiceNovoLayout.DaListaObservacoesTurma(pkTurma)(2)

        Dim footer As DTOReport.FooterDataPautaFrequencia = New DTOReport().GetFooterDataPautaFrequencia(pkTurma)

        ' Unlike the exam layout, this passes False and a fixed "Ex" label.
        Dim rFactory As New EB031_EX_PautaFinal(
            NomeReduzidoRelatorio,
            cache.AnoLectivo.Texto,
            turmaService.DaNomeAnoTurma(pkTurma),
            escolaService.DaNomeEscolaPelaTurma(pkTurma),
            nomePeriodo,
            turmaService.DaDesignacaoTurma(pkTurma),
            legendaNotas,
            footer.TituloSecretario,
            footer.Secretario,
            footer.DT,
            footer.TituloDocente,
            footer.NomeOrgaoGestao,
            footer.OrgaoGestao,
            comEstatistica, False,
            footer.EscondeData, footer.EscondeDiretor, footer.EscondeDT, footer.EscondeSecretario,
            "Ex", If(trancado, "--", ""), txtAlineas, txtObs, footer.MostraLogoFSE)


        Dim HeaderDictionary = New Dictionary(Of String, Object)

        Dim FooterDictionary = New Dictionary(Of String, Object)

        For i = 1 To lDisciplinas.Count()
            HeaderDictionary("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
        Next

        ' Statistics work exactly as in the exam layout, with DaDTNiveis refilling the shared
        ' lists before they are read.
        If comEstatistica Then
            Dim dtNiveis As DataTable = DaDTNiveis(dt, lDisciplinas.Count())

            rFactory.AddSubNivelSource(dtNiveis)

            For i = 1 To lDisciplinas.Count()

                FooterDictionary("TN_Disc" & CType(i, String)) = CType(_lNeg(i - 1), String)
                FooterDictionary("TP_Disc" & CType(i, String)) = CType(_lPos(i - 1), String)
                FooterDictionary("PN_Disc" & CType(i, String)) = _lPercNeg(i - 1)
                FooterDictionary("PP_Disc" & CType(i, String)) = _lPercPos(i - 1)

            Next
        End If

        Dim uSerivce2 As New GLOBAL_.UtilService
        Dim FormulasRow As New EB031_EX_PautaFinal.Formula.Nota
        Dim FormulasFooter As New EB031_EX_PautaFinal.Formula.Percentagem


        uSerivce2.SetValuesOfDictionaryTo(HeaderDictionary, FormulasRow)

        uSerivce2.SetValuesOfDictionaryTo(FooterDictionary, FormulasFooter)

        rFactory.AddSource(dt)

        rFactory.AddSubRow(FormulasFooter)
        rFactory.SetCabecalhoDaTabela(FormulasRow)
        rFactory.SetToReport()


        AddPage(rFactory, tipo, excelComRodape)


    End Sub

    ''' <summary>
    ''' Counts final grades (columns CF1…CFn of dt) per level from 1 to 5 for each discipline on the
    ''' page, returning one row per level. The Negativas column is 1 for levels 1 and 2 and 0
    ''' otherwise. It also refills the four list fields with totals and percentages.
    ''' </summary>
    Private Function DaDTNiveis(dt As DataTable, numDisciplinas As Int32) As DataTable
        Dim periodo = "CF"

        _lNeg = New List(Of Int32)
        _lPos = New List(Of Int32)
        _lPercNeg = New List(Of String)
        _lPercPos = New List(Of String)

        'prepara a tabela
        Dim dtNiveis As New DataTable

        dtNiveis.Columns.Add("Niveis", GetType(String))
        For d = 1 To numDisciplinas
            dtNiveis.Columns.Add("Disc" & d, GetType(String))
        Next
        dtNiveis.Columns.Add("Negativas", GetType(Int32))
        dtNiveis.AcceptChanges()

        ' The filter is written as text; for example, level 2 of discipline 3 gives "CF3 = '2'".
        ' The count is stored as a string in the row.
        For n = 1 To 5
            Dim lContent As New List(Of String)

            lContent.Add("Níveis iguais a " & n)
            For d = 1 To numDisciplinas
                lContent.Add(dt.Select(periodo & d & " = '" & n & "'").Length)
            Next

            'total de negativas
            If n = 1 OrElse n = 2 Then
                lContent.Add("1")
            Else
                lContent.Add("0")
            End If

            dtNiveis.Rows.Add(lContent.ToArray())
        Next


        For d = 1 To numDisciplinas

            ' A loop-local copy is used inside the lambda that filters by the CF column.
            Dim dInd = d
            Dim disciplina = "Disc" & dInd
            Dim totNeg As Int32 = 0
            Dim totPos As Int32 = 0

            ' Sums the level counts for this discipline over the negative rows and the positive
            ' rows.
            Dim neg As Int32 = dtNiveis.Select("Negativas = 1").Sum(Function(x) CInt(x.Item(disciplina)))
            Dim pos As Int32 = dtNiveis.Select("Negativas = 0").Sum(Function(x) CInt(x.Item(disciplina)))

            'total de níveis negativos 
            totNeg = neg + dt.Select("Positiva" & d & " = 0").
                Where(Function(x) Not IsNumeric(x.Item(periodo & dInd))).
                Count

            'total de níveis positivos
            totPos = pos + dt.Select("Positiva" & d & " = 1").
                Where(Function(x) Not IsNumeric(x.Item(periodo & dInd))).
                Count

            ' Each total also includes students whose CF value is not numeric; they are classified
            ' by their Positiva{d} flag, where 0 counts as negative and 1 as positive.
            _lNeg.Add(totNeg)
            _lPos.Add(totPos)


            ' Percentages use banker's rounding. For example, 1 negative and 7 positives give 12.5
            ' rounded to 12% and 87.5 rounded to 88%.
            Dim totDisc = totNeg + totPos

            Dim percNegTotNeg As Int32 = 0
            Dim percPosTotPos As Int32 = 0

            ' A discipline with no counted students keeps both percentages at 0%.
            If totDisc > 0 Then
                percNegTotNeg = CInt(Math.Round(totNeg / totDisc * 100, 0, MidpointRounding.ToEven))
                percPosTotPos = CInt(Math.Round(totPos / totDisc * 100, 0, MidpointRounding.ToEven))
            End If

            _lPercNeg.Add(percNegTotNeg & "%")
            _lPercPos.Add(percPosTotPos & "%")


        Next

        dtNiveis.AcceptChanges()

        Return dtNiveis
    End Function


End Class
