' Implements a report button for a class assessment sheet, from the click through to a published
' file. Print checks that a class is selected and opens a pre-print options dialog, which calls
' back into Imprime with the user's choices. Imprime stores the output format and the absences
' flag in fields, packs everything else into a MyData object and starts an asynchronous task.
' RunAsync turns each selected class into one page: it fetches the subjects, builds a DataTable
' through one of two data-source methods, fills a layout and adds the page. FinishAsync publishes
' the added pages and keeps the bytes for the PDF property.
Imports Telerik.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core
Imports InovarMais.Core.[Shared]
Imports InovarMais.Core.Extensions.Data
Imports System.Linq
Imports InovarMais.Core.Messaging
Imports Relatorios.Alunos
Imports Relatorios.Common

''' <summary>
'''  * @Modulo Alunos
'''  * @Relatorio I3Gbk0306r1
''' </summary>
Public Class EB013
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Fields"

    ''' <summary>
    ''' Defaults to True, so a plain button click publishes with sending on; the Print(send)
    ''' overload replaces it before the dialog opens, and FinishAsync reads it only at the very end.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Bytes returned by PublishWithFileName; stays Nothing until FinishAsync has run at least
    ''' once.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Output format chosen in the dialog; every page added by either layout method uses it.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _periodo As Integer
    ''' <summary>
    ''' Set in Imprime before the background task starts and read there. It picks the layout with or
    ''' without absence columns and decides whether absence abbreviations are appended to the
    ''' legend.
    ''' </summary>
    Private _comFaltas As Boolean

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns the last published document, or Nothing if no run has finished yet.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' A click runs the parameterless Print. The button text is computed from the type name and the
    ''' code "EB013" through PrintHelper.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB013")
        Me.ButtonToolTip = "Pauta de Avaliação"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    ''' <summary>
    ''' The long report name is simply the tooltip text set in the constructor.
    ''' </summary>
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Recomputed from ButtonText on each read. The result is the title passed to every layout and
    ''' the file name used when publishing.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' _send must be set before Print, because the value is only read later, when the asynchronous
    ''' task finishes.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub



    ''' <summary>
    ''' Overridable so derived buttons can offer the report to other teaching levels.
    ''' </summary>
    Public Overridable ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
              NivelEnsino.BASICO_2_CICLO, NivelEnsino.BASICO_3_CICLO, NivelEnsino.Master
              }
        End Get
    End Property

    ''' <summary>
    ''' Every enum value is first set to False so the dictionary holds a key for each one. Then only
    ''' Turma and Turmas are marked; for example, an enum of six values yields six keys, two of them
    ''' True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each e As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                r(e) = False
            Next

            r(ReportDataNeeded.Turma) = True
            r(ReportDataNeeded.Turmas) = True

            Return r
        End Get
    End Property

    ''' <summary>
    ''' Publishes the click message first, then requires either a single selected class (FK_Turma
    ''' not zero) or a non-empty Turmas collection. If both are missing it shows a warning and
    ''' returns without opening the dialog.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(MyBase.SessionId))
        Dim cHelper = SessionHelper.GetFromSession
        If (cHelper.Report.FK_Turma = 0 AndAlso cHelper.Report.Turmas.Count = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' Offers Momentos when the school uses semesters in the current year, otherwise Periodo.
        ' Estatistica_Mencoes and ComAverbamento receive True as their argument. Imprime runs only
        ' when the dialog is confirmed.
        PrePrint.Open(AddressOf Imprime,
                      {If(Vars.SingularCases.EscolaUsaSemestres(cHelper.AnoLectivo.Inteiro),
                          Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Momentos, New Object() {}),
                          Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodo, New Object() {})),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Estatistica_Mencoes, New Object() {True}),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Sombreado, New Object() {}),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.FormatoNomeAluno, New Object() {}),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComFaltas, New Object() {}),
                       Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComAverbamento, New Object() {True})}
)
    End Sub

    ''' <summary>
    ''' Runs on dialog confirmation. It moves the dialog choices, the session's class selection and
    ''' the application config into one MyData object, so the background work needs nothing from the
    ''' UI.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        _tipo = data.Formato
        _periodo = data.Periodo

        _comFaltas = data.ComFaltas
        Dim sh = SessionHelper.GetFromSession
        ' Both the list of class keys and the single FK_Turma are passed; RunAsync decides which
        ' one to use.
        Dim data2 = New MyData(data.Estatistica, data.Trancado,
                               sh.Report.Turmas.Keys.ToList(),
                               sh.Report.FK_Turma,
                               data.Periodo, data.FormatoNomeAluno, data.ComAverbamentos,
                               data.Momento,
                               ApplicationHelper.GetFromApplication.Config.MostrarCFNaPauta,
                               UtilsNewLayout.DaListaDatasPeriodos)
        ' Attached after construction because later steps read Sombreado, ComAgregacaoMencoes,
        ' ExcelComRodape and others from it, and FinishAsync hands it to publishing.
        data2.PrePrintConfis = data

        ' RunAsync adds the pages and FinishAsync publishes them after it. Both lambdas capture
        ' the same data2, so everything collected in the first step is available to the second.
        Dim t As New ASyncTask(300, "", Nothing)
        t.Run(Sub() RunAsync(data2), Sub() FinishAsync(data2))
    End Sub

    ''' <summary>
    ''' The multi-class list takes precedence; the single class is used only when the list is empty.
    ''' For example, Turmas keys {12, 15} produce two calls and FK_Turma is ignored, while an empty
    ''' list with FK_Turma 7 produces one call for class 7.
    ''' </summary>
    Private Sub RunAsync(data As MyData)
        If (data.PKs_Turma.Count > 0) Then
            For Each id As Integer In data.PKs_Turma
                DivideDisciplinas(data,
                                  id, data.Periodo,
                                  data.PrePrintConfis.Sombreado,
                                  data.FormatoNome,
                                  data.PrePrintConfis.ComAverbamentos, data.PrePrintConfis.ComAgregacaoMencoes,
                                  data.PrePrintConfis.Estatistica, data.MostrarCFNaPauta)
            Next
        Else
            DivideDisciplinas(data,
                              data.PK_Turma, data.Periodo,
                              data.PrePrintConfis.Sombreado,
                              data.PrePrintConfis.FormatoNomeAluno,
                              data.PrePrintConfis.ComAverbamentos, data.PrePrintConfis.ComAgregacaoMencoes,
                              data.PrePrintConfis.Estatistica, data.MostrarCFNaPauta)
        End If
    End Sub

    ''' <summary>
    ''' Publishes every page added by the layout methods during RunAsync and stores the returned
    ''' bytes for the PDF property.
    ''' </summary>
    Private Sub FinishAsync(data As MyData)
        _pdf = MyBase.PublishWithFileName(_send, data.PrePrintConfis, Me.NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Base version returns the class's subjects from TurmaServiceNovoLayout with the flags True,
    ''' False. It is Overridable so derived buttons can supply a different subject list.
    ''' </summary>
    Public Overridable Function GetDisciplinas(pkTurma As Integer, periodo As Integer) As List(Of DALDTOs.DTODisciplina)
        Dim tService = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim lDisciplinas = tService.DaListaDeDisciplinasNaTurma(pkTurma, True, False)
        Return lDisciplinas
    End Function

    ''' <summary>
    ''' Fetches the subject list once per class and shares it between the data source and the column
    ''' headers. The CF flag here comes from the application config: True selects ImprimeMapa013,
    ''' False selects the absence-totals path.
    ''' </summary>
    Private Sub DivideDisciplinas(dto As MyData, pkTurma As Integer, periodo As Integer, sombreado As Boolean,
                                  formatoNome As FormatoNomeAluno, comAverbamento As Boolean, MencoesAgregadas As Boolean,
                                  MostraEstatistica As Boolean, MostraCFnaPauta As Boolean)

        Dim lDisciplinas = GetDisciplinas(pkTurma, periodo)

        If MostraCFnaPauta Then
            ImprimeMapa013(dto, pkTurma, periodo, lDisciplinas, sombreado, formatoNome, comAverbamento,
                           MencoesAgregadas, MostraEstatistica, MostraCFnaPauta)

        Else
            ImprimeMapa013ComFaltasTotais(dto, pkTurma, periodo, lDisciplinas, sombreado,
                                          formatoNome, comAverbamento, MencoesAgregadas,
                                          MostraEstatistica, MostraCFnaPauta)
        End If
    End Sub

    ''' <summary>
    ''' Retorna datasource para o relatório.
    ''' </summary>
    Public Overridable Function GetDataSource(pkTurma As Integer,
                                              periodo As Integer,
                                              lDisciplinas As List(Of DALDTOs.DTODisciplina),
                                              formatoNome As FormatoNomeAluno, comAverbamento As Boolean,
                                              MostraCF As Boolean,
                                              faltasPorPeriodo As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                                              anoLetivo As Integer, numPautaTurmaProcesso As Boolean,
                                              ordenarPautaAlfabeticamente As Boolean, totalAulasFaltasPorPeriodo As Boolean,
                                              listaDatasPeriodos As List(Of Date)) As DataTable


        ' No momento means a period-based year. The start, end and maximum situation dates are
        ' then built from the period, the period date list and the totals flag, and passed to the
        ' period listing.
        If (momento Is Nothing) Then
            Dim dtsPeriodo = Impressao.Helper.BuildDatasPeriodos(periodo, listaDatasPeriodos, totalAulasFaltasPorPeriodo)
            Return New InovarServices.EnsinoBasico.Impressao.EB013().Listar(pkTurma, periodo,
                                                                    dtsPeriodo.DataInicio,
                                                                    dtsPeriodo.DataTermo,
                                                                    dtsPeriodo.DataMaxSituacaoEF,
                                                                    lDisciplinas, numPautaTurmaProcesso,
                                                                    anoLetivo, ordenarPautaAlfabeticamente,
                                                                    formatoNome, comAverbamento, MostraCF)
        Else
            ' Semester years skip the date list and the period number; the shared semester listing
            ' is called with False as its last argument.
            Return Semestres.Relatorios.EB013.Listar(pkTurma,
                                                                    momento,
                                                                    lDisciplinas, numPautaTurmaProcesso,
                                                                    anoLetivo, ordenarPautaAlfabeticamente,
                                                                    formatoNome, comAverbamento, MostraCF, False)

        End If
    End Function
    '----------------
    ' além de retornar o datasource sem CF, retorna tb a qte total de faltas
    '--------------
    Public Overridable Function GetDataSourceTotaisFaltas(pkTurma As Integer,
                                              periodo As Integer,
                                              lDisciplinas As List(Of DALDTOs.DTODisciplina),
                                              formatoNome As FormatoNomeAluno, comAverbamento As Boolean,
                                              MostraCFnaPauta As Boolean,
                                              faltasPorPeriodo As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                                              anoLetivo As Integer, numPautaTurmaProcesso As Boolean,
                                              ordenarPautaAlfabeticamente As Boolean, totalAulasFaltasPorPeriodo As Boolean,
                                              listaDatasPeriodos As List(Of Date)) As DataTable

        ' Same branching as GetDataSource, but a period-based year uses the totals listing.
        ' Semester years reach the same semester listing as GetDataSource, distinguished only by
        ' True as the last argument.
        If (momento Is Nothing) Then
            Dim dtsPeriodo = Impressao.Helper.BuildDatasPeriodos(periodo, listaDatasPeriodos, totalAulasFaltasPorPeriodo)
            Return New InovarServices.EnsinoBasico.Impressao.EB013_ComFaltasTotais().Listar(pkTurma, periodo,
                                                                    dtsPeriodo.DataInicio,
                                                                    dtsPeriodo.DataTermo,
                                                                    dtsPeriodo.DataMaxSituacaoEF,
                                                                    lDisciplinas, numPautaTurmaProcesso,
                                                                    anoLetivo, ordenarPautaAlfabeticamente,
                                                                    formatoNome, comAverbamento, MostraCFnaPauta)
        Else
            Return Semestres.Relatorios.EB013.Listar(pkTurma,
                                                                    momento,
                                                                    lDisciplinas, numPautaTurmaProcesso,
                                                                    anoLetivo, ordenarPautaAlfabeticamente,
                                                                    formatoNome, comAverbamento, MostraCFnaPauta, True)
        End If
    End Function

#Region "Especifico"

    ''' <summary>
    ''' Builds one page for one class. The steps are: data table, qualitative grade list, legend,
    ''' subject headers, optional statistics, then one of two layouts chosen by _comFaltas.
    ''' </summary>
    Private Sub ImprimeMapa013(dto2 As MyData, pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of DALDTOs.DTODisciplina), sombreado As Boolean,
                               formatoNome As FormatoNomeAluno, comAverbamento As Boolean, MencoesAgregadas As Boolean, MostraEstatistica As Boolean, MostraCFnaPauta As Boolean)
        Dim my = dto2.MyApp
        Dim mySession = dto2.MySession

        ' TotalAulasFaltasPorPeriodo fills both the faltasPorPeriodo and the
        ' totalAulasFaltasPorPeriodo parameters; only the latter affects the date range.
        Dim dt = GetDataSource(pkTurma, periodo, lDisciplinas, formatoNome, comAverbamento, MostraCFnaPauta,
                               my.Config.TotalAulasFaltasPorPeriodo, dto2.Momento, mySession.AnoLectivo.Inteiro,
                               my.Config.NumPautaTurmaProcesso, my.Config.OrdenarPautaAlfabeticamente,
                               my.Config.TotalAulasFaltasPorPeriodo, dto2.ListaDatasPeriodo)

        ' A class with no rows adds no page. The return also protects the later reads of
        ' dt.Rows(0), which need at least one row.
        If (dt.Rows.Count = 0) Then
            Exit Sub
        End If

        ' The teaching-level IDs of the class select which qualitative grades of the school are
        ' loaded.
        Dim niveis = New CurriculosService().DaIDNivelEnsinoPelaTurma(pkTurma)
        Dim lNotas = New CurriculosService().DaListaNotasAvaliacaoQualitativa(my.Escola.ID, niveis, True, False)

        ' Keeps active grades whose Valor is none of "I", "S", "B" or "MB". The filtered list is
        ' used only by the statistics. VB's And evaluates all the comparisons, not just until the
        ' first False.
        Dim lNotasNiveis As List(Of DALDTOs.DTOTipoAvaliacao) = lNotas.
            Where(Function(x)
                      Return x.Activo _
                          And x.Valor <> "I" _
                          And x.Valor <> "S" _
                          And x.Valor <> "B" _
                          And x.Valor <> "MB"
                  End Function).ToList

        Dim tService As New InovarServices.EnsinoBasico.TurmaService
        Dim eService As New GLOBAL_.EscolaService
        Dim uService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim Util = New GLOBAL_.UtilService
        ' False selects the justified/unjustified absence wording, used when _comFaltas is on.
        Dim LegendaNota As String = BuildLegendaEB013(dt, _comFaltas, False)
        ' Both legend and alinea text come from the first row only; the other rows are not
        ' consulted.
        Dim Alinea As String = dt.Rows(0).Try("LegendaAlinea")
        Dim ft = dto2.GetFooterDataPautaFrequencia(pkTurma)
        Dim utilService = New GLOBAL_.UtilService
        Dim di As New Dictionary(Of String, Object)
        ' Keys are 1-based while the list is 0-based. For example, three subjects give Disc1,
        ' Disc2 and Disc3, holding the short names at indexes 0 to 2; they become the table header
        ' below.
        For i = 1 To lDisciplinas.Count
            di($"Disc{i}") = lDisciplinas(i - 1).NomeReduzido
        Next

        ' Empty defaults, so with statistics off the layout still receives an empty percentage row
        ' and no level rows.
        Dim dictEstatisticaPosNeg As New Dictionary(Of String, Object)
        Dim dtNiveis As New DataTable
        If (dto2.Estatistica) Then
            ' The statistics take the CF flag from the application config, not from the
            ' MostraCFnaPauta parameter.
            Dim estatistica = Impressao.EB013.GetEstatisticaAndFillDictionary(dt, lDisciplinas, dto2.MyApp.Config.MostrarCFNaPauta, MencoesAgregadas, lNotasNiveis)
            dictEstatisticaPosNeg = estatistica.DictionaryPosNeg
            dtNiveis = estatistica.DTNiveis
        End If

        ' TAP statistics are hidden when the class-year lookup returns True for
        ' NivelEnsino.Master.
        Dim MostraEstatisticaTAP As Boolean = True
        If uService.VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.Master) Then
            MostraEstatisticaTAP = False
        End If

        ' For example, legend "X" and alinea "Y" give "Legenda: X", a new line, then "Alineas: Y".
        ' An empty legend with a non-empty alinea makes the text start with a new line.
        Dim Info = ""
        If LegendaNota <> "" Then Info &= "Legenda: " & LegendaNota
        If Alinea <> "" Then Info &= vbNewLine & "Alineas: " & Alinea

        ' Produces the semester name when Momento is set, otherwise the period name.
        Dim nomePeriodoOuSemestre = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto2.Momento, periodo)
        ' Both layouts receive the same arguments. Not comAverbamento is passed, so the parameter
        ' is True when annotations were not requested.
        If _comFaltas Then
            Dim r As New EB059(Me.NomeReduzidoRelatorio,
                                    dto2.MySession.AnoLectivo.Texto,
                                    tService.DaDesignacaoTurma(pkTurma),
                                    eService.DaNomeEscolaPelaTurma(pkTurma),
                                    tService.DaNomeAnoTurma(pkTurma),
                                    nomePeriodoOuSemestre, Info,
                                    ft.DT, ft.TituloDocente, ft.OrgaoGestao, sombreado,
                                     ft.EscondeDiretor, ft.EscondeDT, ft.EscondeData, Not comAverbamento, ft.NomeOrgaoGestao,
                                     MencoesAgregadas, MostraEstatistica, MostraEstatisticaTAP, ft.MostraLogoFSE)
            Dim f As New EB013_interface.Formula.Nota()
            utilService.SetValuesOfDictionaryTo(di, f)

            Dim p As New EB013_interface.Percentagem()
            utilService.SetValuesOfDictionaryTo(dictEstatisticaPosNeg, p)

            ' Data, percentage row, level rows and header are all set before SetToReport, and the
            ' page is added only afterwards, in the chosen format and with the dialog's Excel
            ' footer option.
            r.AddSource(dt)
            r.AddSubRow(p)
            r.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            r.SetCabecalhoDaTabela(f)
            r.SetToReport()

            MyBase.AddPage(r, _tipo, dto2.PrePrintConfis.ExcelComRodape)
        Else
            ' Layout without absence columns; it gets the same data table and statistics as the
            ' branch above.
            Dim r As New EB059_SemFaltas(Me.NomeReduzidoRelatorio,
                                    dto2.MySession.AnoLectivo.Texto,
                                    tService.DaDesignacaoTurma(pkTurma),
                                    eService.DaNomeEscolaPelaTurma(pkTurma),
                                    tService.DaNomeAnoTurma(pkTurma),
                                    nomePeriodoOuSemestre, Info,
                                    ft.DT, ft.TituloDocente, ft.OrgaoGestao, sombreado,
                                    ft.EscondeDiretor, ft.EscondeDT, ft.EscondeData,
                                    Not comAverbamento, ft.NomeOrgaoGestao,
                                    MencoesAgregadas, MostraEstatistica, MostraEstatisticaTAP, ft.MostraLogoFSE)
            Dim f As New EB013_interface.Formula.Nota()
            utilService.SetValuesOfDictionaryTo(di, f)

            Dim p As New EB013_interface.Percentagem()
            utilService.SetValuesOfDictionaryTo(dictEstatisticaPosNeg, p)

            r.AddSource(dt)
            r.AddSubRow(p)
            r.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            r.SetCabecalhoDaTabela(f)
            r.SetToReport()

            MyBase.AddPage(r, _tipo, dto2.PrePrintConfis.ExcelComRodape)
        End If
    End Sub
    ''' <summary>
    ''' Mirrors ImprimeMapa013 with three differences: data from GetDataSourceTotaisFaltas, a legend
    ''' with total-absence wording, and a totals layout when _comFaltas is on. The TAP statistics
    ''' flag is always True here.
    ''' </summary>
    Private Sub ImprimeMapa013ComFaltasTotais(dto2 As MyData, idTurma As Integer, periodo As Integer, lDisciplinas As List(Of DALDTOs.DTODisciplina), sombreado As Boolean,
                          formatoNome As FormatoNomeAluno, comAverbamento As Boolean, MencoesAgregadas As Boolean, MostraEstatistica As Boolean,
                               MostraCFnaPauta As Boolean)
        Dim my = dto2.MyApp
        Dim mySession = dto2.MySession

        Dim dt = GetDataSourceTotaisFaltas(idTurma, periodo, lDisciplinas, formatoNome, comAverbamento, MostraCFnaPauta,
                                           my.Config.TotalAulasFaltasPorPeriodo, dto2.Momento, mySession.AnoLectivo.Inteiro,
                                           my.Config.NumPautaTurmaProcesso, my.Config.OrdenarPautaAlfabeticamente,
                                           my.Config.TotalAulasFaltasPorPeriodo, dto2.ListaDatasPeriodo)

        ' Skips the class when it has no rows, which also keeps the first-row reads below valid.
        If (dt.Rows.Count = 0) Then
            Exit Sub
        End If

        Dim niveis = New CurriculosService().DaIDNivelEnsinoPelaTurma(idTurma)
        Dim lNotas = New CurriculosService().DaListaNotasAvaliacaoQualitativa(my.Escola.ID, niveis, True, False)

        ' Same grade filter as in ImprimeMapa013; it feeds only the statistics.
        Dim lNotasNiveis As List(Of DALDTOs.DTOTipoAvaliacao) = lNotas.
            Where(Function(x)
                      Return x.Activo _
                          And x.Valor <> "I" _
                          And x.Valor <> "S" _
                          And x.Valor <> "B" _
                          And x.Valor <> "MB"
                  End Function).ToList

        Dim tService As New InovarServices.EnsinoBasico.TurmaService
        Dim eService As New GLOBAL_.EscolaService
        Dim uService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim Util = New GLOBAL_.UtilService
        ' True selects the FT/FI wording that matches the total-absence columns.
        Dim LegendaNota As String = BuildLegendaEB013(dt, _comFaltas, True)
        Dim Alinea As String = dt.Rows(0).Try("LegendaAlinea")
        Dim ft = dto2.GetFooterDataPautaFrequencia(idTurma)
        Dim utilService = New GLOBAL_.UtilService
        Dim di As New Dictionary(Of String, Object)
        ' Builds the same 1-based Disc keys from the subject list, used as the header formula
        ' values.
        For i = 1 To lDisciplinas.Count
            di($"Disc{i}") = lDisciplinas(i - 1).NomeReduzido
        Next

        Dim dictEstatisticaPosNeg As New Dictionary(Of String, Object)
        Dim dtNiveis As New DataTable
        ' Statistics are computed only when requested in the dialog; otherwise the empty defaults
        ' above are used.
        If (dto2.Estatistica) Then
            Dim estatistica = Impressao.EB013.GetEstatisticaAndFillDictionary(dt, lDisciplinas, dto2.MyApp.Config.MostrarCFNaPauta, MencoesAgregadas, lNotasNiveis)
            dictEstatisticaPosNeg = estatistica.DictionaryPosNeg
            dtNiveis = estatistica.DTNiveis
        End If

        Dim Info = ""
        If LegendaNota <> "" Then Info &= "Legenda: " & LegendaNota
        If Alinea <> "" Then Info &= vbNewLine & "Alineas: " & Alinea

        Dim nomePeriodoOuSemestre = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto2.Momento, periodo)
        If _comFaltas Then


            ' Layout with total-absence columns. The TAP statistics argument is fixed at True,
            ' with no Master check in this path.
            Dim r As New EB059_ComFaltasTotais(Me.NomeReduzidoRelatorio,
                                mySession.AnoLectivo.Texto,
                                tService.DaDesignacaoTurma(idTurma),
                                eService.DaNomeEscolaPelaTurma(idTurma),
                                tService.DaNomeAnoTurma(idTurma),
                                nomePeriodoOuSemestre, Info,
                                ft.DT, ft.OrgaoGestao, ft.TituloDocente, sombreado,
                                ft.EscondeDiretor, ft.EscondeDT, ft.EscondeData, Not comAverbamento, ft.NomeOrgaoGestao,
                                MencoesAgregadas, MostraEstatistica, True, ft.MostraLogoFSE)
            Dim f As New EB013_interface.Formula.Nota()
            Dim p As New EB013_interface.Percentagem()
            utilService.SetValuesOfDictionaryTo(dictEstatisticaPosNeg, p)
            utilService.SetValuesOfDictionaryTo(di, f)
            r.AddSource(dt)
            r.AddSubRow(p)
            r.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            r.SetCabecalhoDaTabela(f)
            r.SetToReport()

            MyBase.AddPage(r, _tipo, dto2.PrePrintConfis.ExcelComRodape)
        Else


            ' Without absences this path uses the same EB059_SemFaltas layout as ImprimeMapa013,
            ' only with a different data table.
            Dim r As New EB059_SemFaltas(Me.NomeReduzidoRelatorio,
                                    mySession.AnoLectivo.Texto,
                                    tService.DaDesignacaoTurma(idTurma),
                                    eService.DaNomeEscolaPelaTurma(idTurma),
                                    tService.DaNomeAnoTurma(idTurma),
                                    nomePeriodoOuSemestre, Info,
                                    ft.DT, ft.TituloDocente, ft.OrgaoGestao, sombreado,
                                    ft.EscondeDiretor, ft.EscondeDT, ft.EscondeData,
                                    Not comAverbamento, ft.NomeOrgaoGestao,
                                    MencoesAgregadas, MostraEstatistica, True, ft.MostraLogoFSE)
            Dim f As New EB013_interface.Formula.Nota()
            utilService.SetValuesOfDictionaryTo(di, f)

            Dim p As New EB013_interface.Percentagem()
            utilService.SetValuesOfDictionaryTo(dictEstatisticaPosNeg, p)

            r.AddSource(dt)
            r.AddSubRow(p)
            r.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            r.SetCabecalhoDaTabela(f)
            r.SetToReport()

            MyBase.AddPage(r, _tipo, dto2.PrePrintConfis.ExcelComRodape)
        End If
    End Sub

    ''' <summary>
    ''' Reads LegendaNota from the first row, so the table must have at least one row, which both
    ''' callers check. The "; " separator is added only when the legend is not empty. For example,
    ''' "A - x" with comFaltas True and faltasTotais False becomes "A - x; FJ - Faltas Justificadas;
    ''' FI - Faltas Injustificadas", and an empty legend gets the absence text with no leading
    ''' separator. With comFaltas False it is returned unchanged.
    ''' </summary>
    Public Shared Function BuildLegendaEB013(dt As DataTable, comFaltas As Boolean, faltasTotais As Boolean) As String
        Dim LegendaNota As String = dt.Rows(0)("LegendaNota")
        If comFaltas Then
            If faltasTotais Then
                LegendaNota &= If(LegendaNota = "", "", "; ") & "FT - Faltas Totais; FI - Faltas Injustificadas"
            Else
                LegendaNota &= If(LegendaNota = "", "", "; ") & "FJ - Faltas Justificadas; FI - Faltas Injustificadas"
            End If
        End If
        Return LegendaNota
    End Function

#End Region

#End Region

    ''' <summary>
    ''' Carries the dialog choices and the class selection from Imprime into the background task.
    ''' The base DTOReport supplies the MyApp, MySession, PrePrintConfis and
    ''' GetFooterDataPautaFrequencia members used above.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

#Region "Properties"

        Property Estatistica As Boolean
        Property Trancado As Boolean
        Property Periodo As Integer
        Property ComAverbamento As Boolean
        ''' <summary>
        ''' Keys of the selected classes; an empty list makes RunAsync fall back to PK_Turma.
        ''' </summary>
        Property PKs_Turma As List(Of Integer)
        Property PK_Turma As Integer
        Property FormatoNome As FormatoNomeAluno
        ''' <summary>
        ''' Nothing selects the period branch of both data-source methods; a value selects the
        ''' semester listing.
        ''' </summary>
        Property Momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo
        Property MostrarCFNaPauta As Boolean
        ''' <summary>
        ''' Period date list that BuildDatasPeriodos turns into the start and end dates of the
        ''' listing.
        ''' </summary>
        Property ListaDatasPeriodo As List(Of Date)

#End Region

#Region "Methods"

        ''' <summary>
        ''' Copies the arguments only; PrePrintConfis is not set here and is assigned by the caller
        ''' afterwards.
        ''' </summary>
        Sub New(estatistica As Boolean, trancado As Boolean, pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer,
                formatoNome As FormatoNomeAluno, comAverbamento As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo,
                mostrarCFPauta As Boolean, listaDatasPeriodo As List(Of Date))
            Me.Estatistica = estatistica
            Me.Trancado = trancado
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.FormatoNome = formatoNome
            Me.ComAverbamento = comAverbamento
            Me.Momento = momento
            Me.MostrarCFNaPauta = mostrarCFPauta
            Me.ListaDatasPeriodo = listaDatasPeriodo
        End Sub

#End Region

    End Class

End Class
