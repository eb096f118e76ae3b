' Builds the interim assessment sheet report button. A click checks that a class is selected,
' opens a pre-print options dialog and, through its callback, adds one report page per class
' before publishing all pages as one document whose bytes are kept for the PDF property. Each
' class's rows come from a period-based listing or, when a semester moment is chosen, from a
' semester listing. A configuration flag picks one of two layouts, and the absences option picks a
' report with or without an absences column. The chosen format and period are held in fields
' between the callback and page building.
Imports EnsinoBasico.Helper
Imports EnsinoBasico.Resources
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.Semestres
Imports InovarServices.GLOBAL_

''' <summary>
''' Report button that is wired to its click in the constructor and exposes the published bytes
''' through PDF after Imprime has run.
''' </summary>
Public Class EB013a
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Publish flag read by Imprime when it publishes; it starts True and keeps whatever the last
    ''' Print(send) call stored on this instance.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Registers the parameterless Print as the click action, so a click goes through the class
    ''' check and the pre-print dialog.
    ''' </summary>
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB013a")
        Me.ButtonToolTip = "Pauta de Avaliação Intercalar (Pré e 1º Ciclo)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Recomputed from ButtonText on every read; it is used both as the report title and as the
    ''' published file name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag before starting the normal flow, so the publish step at the end of Imprime
    ''' uses this value and not the default.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

#Region "Options"
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.BASIC_1_CICLO, NivelEnsino.BASIC_2_CICLO}
        End Get
    End Property

    ''' <summary>
    ''' Builds a fresh map on each read: every ReportDataNeeded value starts False, then only Turma
    ''' and Turmas are set True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toReturn As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Seeding every enum value first means a lookup of any key finds an entry instead of
            ' failing.
            For Each k In [Enum].GetValues(GetType(ReportDataNeeded))
                toReturn(k) = False
            Next

            toReturn(ReportDataNeeded.Turma) = True
            toReturn(ReportDataNeeded.Turmas) = True
            Return toReturn
        End Get
    End Property

#End Region

#Region "EB013A"
    ''' <summary>
    ''' Filled only at the end of Imprime; before the first print it is Nothing.
    ''' </summary>
    Private _PDF As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _PDF
        End Get
    End Property

    ''' <summary>
    ''' Format and period saved by Imprime; AddPage reads the format for each page, and the period
    ''' feeds the interim-date check.
    ''' </summary>
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _periodo As Integer

    ''' <summary>
    ''' Entry point for a click: it announces the click, validates the selection and hands control
    ''' to the pre-print dialog, which later calls Imprime.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))
        Dim session = SessionHelper.GetFromSession
        ' A print needs either a single class (FK_Turma not 0) or at least one class in the Turmas
        ' list; with neither it warns and opens no dialog.
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' The first option depends on the school year: schools using semesters get Sombreado,
        ' others get Data; the rest of the options are always offered.
        PrePrint.Open(AddressOf Imprime,
                          If(Vars.SingularCases.EscolaUsaSemestres(session.AnoLectivo.Inteiro), PrePrint.Opcao.Sombreado, PrePrint.Opcao.Data),
                          PrePrint.Opcao.PDF_DOC_Excel,
                          PrePrint.Opcao.Sombreado,
                          PrePrint.Opcao.ComAverbamento,
                          PrePrint.Opcao.Estatistica_Mencoes,
                          PrePrint.Opcao.ComFaltas)
    End Sub

    ''' <summary>
    ''' Dialog callback. It saves the format and period, bundles the choices into MyData, validates
    ''' interim dates, adds pages per class and publishes once.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        ' These must be set before DivideDisciplinas runs, because every AddPage call and the
        ' interim-date check read the fields rather than the dialog data.
        Me._tipo = data.Formato
        Me._periodo = data.Periodo

        Dim session = SessionHelper.GetFromSession
        ' Both the class list and the single class are copied in; which one drives printing is
        ' decided below by whether the list has entries.
        Dim dto As New MyData(data.Estatistica,
                              data.Trancado,
                                  session.Report.Turmas.Keys.ToList,
                                  session.Report.FK_Turma,
                                  data.Periodo,
                              data.NomeAbreviado,
                                  data.ComAverbamentos,
                                  data.MomentoIntercalar)
        ' Kept on the DTO so each page can read the dialog's Excel footer choice when it is added.
        dto.PrePrintConfis = data
        ' This check runs only when no semester moment was chosen. It looks up the interim date
        ' with the period and each class to be printed. If the date is missing, it stops before any
        ' page is added, so nothing is published.
        If data.MomentoIntercalar Is Nothing AndAlso
           If(session.Report.Turmas.Count > 0,
              session.Report.Turmas.Keys.Any(Function(k) Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(_periodo, k)),
              Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(_periodo, session.Report.FK_Turma)) Then
            MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do " & Lang.Periodo.ToLower & " não está definida.")
            Return
        End If

        ' With an empty class list only FK_Turma is printed; with a non-empty list FK_Turma is
        ' ignored and each listed class gets its own pass.
        If Not session.Report.Turmas.Count > 0 Then
            DivideDisciplinas(session.Report.FK_Turma, data.Periodo, data.Sombreado, data.ComAverbamentos, data.ComAgregacaoMencoes, data.Estatistica, dto, ApplicationHelper.GetFromApplication.Config.MostrarCFNaPauta, data.ComFaltas)
        Else
            For Each t In session.Report.Turmas
                DivideDisciplinas(t.Key, data.Periodo, data.Sombreado, data.ComAverbamentos, data.ComAgregacaoMencoes, data.Estatistica, dto, ApplicationHelper.GetFromApplication.Config.MostrarCFNaPauta, data.ComFaltas)
            Next
        End If
        ' Runs once after all classes, so a multi-class selection becomes a single document; it is
        ' reached even if every class produced an empty table and added no page.
        _PDF = PublishWithFileName(Me._send, data, Me.NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Loads the class's discipline list and chooses the layout by the MostrarCFNaPauta
    ''' configuration: True uses ImprimeMapa013, False the variant with total absences.
    ''' </summary>
    Private Sub DivideDisciplinas(pkTurma As Integer, periodo As Integer, sombreado As Boolean, comAverbamentos As Boolean, MostraMencoes As Boolean, MostraEstatistica As Boolean, ByVal dto As MyData, MostraCFPauta As Boolean, comColunaFaltas As Boolean)
        Dim Service As New ImpressoesService
        Dim self As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout()
        ' The same discipline list later fixes the column header order, Disc1 being the first
        ' discipline in this list.
        Dim lDisciplinas As List(Of DTODisciplina) = self.DaListaDeDisciplinasNaTurma(pkTurma, True, False)
        Dim MostraCFNaPauta As Boolean = ApplicationHelper.GetFromApplication.Config.MostrarCFNaPauta
        If MostraCFNaPauta Then
            Me.ImprimeMapa013(pkTurma, periodo, lDisciplinas, sombreado, comAverbamentos, MostraMencoes, MostraEstatistica, dto, MostraCFPauta, comColunaFaltas)
        Else
            Me.ImprimeMapa013ComFaltasTotais(pkTurma, periodo, lDisciplinas, sombreado, comAverbamentos, MostraMencoes, MostraEstatistica, dto, MostraCFPauta, comColunaFaltas)

        End If

    End Sub


    ''' <summary>
    ''' Adds one page for a class in the standard layout: it fetches the rows, builds the footer
    ''' text, optional statistics and column headers, then picks the report with or without an
    ''' absences column.
    ''' </summary>
    Private Sub ImprimeMapa013(pkTurma As Integer, periodo As Integer, lDisciplinas As List(Of DTODisciplina), sombreado As Boolean, comAverbamentos As Boolean, MencoesAgregadas As Boolean, MostraEstatistica As Boolean, ByVal dto As MyData, MostraCFPauta As Boolean, comColunaFaltas As Boolean)

        Dim dt As DataTable
        ' No semester moment means period mode, which needs the class's interim period dates;
        ' otherwise the semester listing is filtered by the moment.
        If dto.Momento Is Nothing Then
            dt = (New InovarServices.EnsinoBasico.Impressao.EB013A).Listar(pkTurma,
                         periodo,
                                 lDisciplinas,
                                 dto.MyApp.Config.NumPautaTurmaProcesso,
                                 dto.MyApp.Config.TotalAulasFaltasPorPeriodo,
                                 dto.MySession.AnoLectivo.Inteiro,
                             UtilsNewLayout.DaListaDatasPeriodosIntercalares(pkTurma),
                             dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                 MostraCFPauta)
        Else
            ' Semester listing; the two trailing flags are False and True here, while the
            ' total-absences variant passes True and True.
            dt = InovarServices.Semestres.Relatorios.EB013.ListarA(pkTurma, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, MostraCFPauta, dto.Momento, False, True)
        End If

        ' An empty table adds no page for this class; the return also protects the read of Rows(0)
        ' below.
        If dt.Rows.Count = 0 Then
            Return
        End If

        Dim UtilService = New InovarServices.GLOBAL_.UtilService
        ' The grading scale depends on the class's teaching level, so the qualitative grade list
        ' is looked up per class.
        Dim idNivelEnsino = (New InovarServices.EnsinoBasico.CurriculosService).DaIDNivelEnsinoPelaTurma(pkTurma)
        Dim lNotasAvaliacao_Qualitativa = (New InovarServices.EnsinoBasico.CurriculosService).DaListaNotasAvaliacaoQualitativa(ApplicationHelper.GetFromApplication.Escola.ID, idNivelEnsino, True, False)
        ' Keeps active grades whose Valor is none of I, S, B or MB; this reduced list is what the
        ' statistics step receives.
        Dim lNotasAvaliacao_Quantitativa = (From x In lNotasAvaliacao_Qualitativa
                                            Where x.Activo = True And
                                                x.Valor <> "I" And x.Valor <> "S" And x.Valor <> "B" And
                                                 x.Valor <> "MB").ToList

        Dim TurmaService = New InovarServices.EnsinoBasico.TurmaService
        Dim EscolaService = New InovarServices.GLOBAL_.EscolaService
        Dim TurmaService_NewLayout = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim UtilsService As New InovarServices.GLOBAL_.UtilService

        ' Third argument False here and True in the total-absences variant; the absences flag is
        ' passed through as chosen in the dialog.
        Dim legenda As String = EB013.BuildLegendaEB013(dt, comColunaFaltas, False)
        ' The alinea legend is read only from the first row, so it is assumed to be the same on
        ' every row.
        Dim alinea = dt.Rows(0).Try("LegendaAlinea")

        ' Footer data (director, class teacher, management body, hide flags, logo) is fetched per
        ' class and passed into the report constructor.
        Dim ddd = dto.GetFooterDataPautaFrequencia(pkTurma)

        Dim dict As New Dictionary(Of String, Object)
        Dim dtNiveis As DataTable = New DataTable
        ' Without statistics, dict stays empty and dtNiveis is an empty table, so the percentage
        ' row is filled from no keys and no level rows are added.
        If dto.Estatistica Then
            Dim estatisticaAndDictionary = InovarServices.EnsinoBasico.Impressao.EB013.GetEstatisticaAndFillDictionary(dt, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta, MencoesAgregadas, lNotasAvaliacao_Quantitativa)
            dict = estatisticaAndDictionary.DictionaryPosNeg
            dtNiveis = estatisticaAndDictionary.DTNiveis
        End If

        ' The dictionary keys are applied to this object, which is then attached as the report's
        ' sub-row.
        Dim positivasenegativas As New Relatorios.Alunos.EB013_interface.Percentagem
        UtilService.SetValuesOfDictionaryTo(dict, positivasenegativas)

        ' Example: legend "A" and alinea "B" give "Legenda: A", a line break, then "Alineas: B";
        ' with an empty legend the text starts with the line break.
        Dim concatrodapes = ""
        If legenda <> "" Then concatrodapes &= "Legenda: " & legenda
        If alinea <> "" Then concatrodapes &= vbNewLine & "Alineas: " & alinea

        ' The period label comes from the semester moment when one is set, otherwise from the
        ' period number.
        Dim periodoString As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Momento, periodo)
        ' The absences option picks EB059, which has an absences column, or EB059_SemFaltas; both
        ' get the same arguments and data.
        If comColunaFaltas Then
            Dim rpt_A As New Relatorios.Alunos.EB059(Me.NomeReduzidoRelatorio,
                                                     dto.MySession.AnoLectivo.Texto,
                                                     TurmaService.DaDesignacaoTurma(pkTurma),
                                                     EscolaService.DaNomeEscolaPelaTurma(pkTurma),
                                                     TurmaService.DaNomeAnoTurma(pkTurma), periodoString, concatrodapes, ddd.DT, ddd.TituloDocente, ddd.OrgaoGestao, sombreado, ddd.EscondeDiretor, ddd.EscondeDT, ddd.EscondeData, Not comAverbamentos, ddd.NomeOrgaoGestao,
                                                     MencoesAgregadas,
                                                     MostraEstatistica, True, ddd.MostraLogoFSE)

            Dim dictNota As New Dictionary(Of String, Object)

            ' Maps header keys to short discipline names by position: with three disciplines the
            ' keys are Disc1, Disc2 and Disc3, taken from list items 0 to 2.
            For i As Integer = 1 To lDisciplinas.Count
                dictNota("Disc" & i) = lDisciplinas(i - 1).NomeReduzido
            Next
            Dim x As New Relatorios.Alunos.EB013_interface.Formula.Nota
            UtilService.SetValuesOfDictionaryTo(dictNota, x)

            ' Rows, percentage row, level rows and header are all attached before SetToReport,
            ' which comes last in this sequence.
            rpt_A.AddSource(dt)
            rpt_A.AddSubRow(positivasenegativas)           'positivasenegativas
            rpt_A.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            rpt_A.SetCabecalhoDaTabela(x)

            rpt_A.SetToReport()
            ' Each call adds one page to the document that Imprime publishes at the end.
            Me.AddPage(rpt_A, Me._tipo, dto.PrePrintConfis.ExcelComRodape)
        Else
            ' Same steps as the branch above, using the report without an absences column.
            Dim rpt_A As New Relatorios.Alunos.EB059_SemFaltas(Me.NomeReduzidoRelatorio,
                                                     dto.MySession.AnoLectivo.Texto,
                                                     TurmaService.DaDesignacaoTurma(pkTurma),
                                                     EscolaService.DaNomeEscolaPelaTurma(pkTurma),
                                                     TurmaService.DaNomeAnoTurma(pkTurma), periodoString, concatrodapes, ddd.DT, ddd.TituloDocente, ddd.OrgaoGestao, sombreado, ddd.EscondeDiretor, ddd.EscondeDT, ddd.EscondeData, Not comAverbamentos, ddd.NomeOrgaoGestao,
                                                     MencoesAgregadas,
                                                     MostraEstatistica, True, ddd.MostraLogoFSE)

            Dim dictNota As New Dictionary(Of String, Object)

            For i As Integer = 1 To lDisciplinas.Count
                dictNota("Disc" & i) = lDisciplinas(i - 1).NomeReduzido
            Next
            Dim x As New Relatorios.Alunos.EB013_interface.Formula.Nota
            UtilService.SetValuesOfDictionaryTo(dictNota, x)

            rpt_A.AddSource(dt)
            rpt_A.AddSubRow(positivasenegativas)           'positivasenegativas
            rpt_A.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            rpt_A.SetCabecalhoDaTabela(x)

            rpt_A.SetToReport()
            Me.AddPage(rpt_A, Me._tipo, dto.PrePrintConfis.ExcelComRodape)
        End If

    End Sub
#End Region

#Region "EB013A_ComFaltasTotais"

    ''' <summary>
    ''' Total-absences layout: same flow as ImprimeMapa013 but with the total-absences listing and
    ''' its report class; the empty-table check comes after the grade lists are loaded.
    ''' </summary>
    Private Sub ImprimeMapa013ComFaltasTotais(idTurma As Integer, periodo As Integer, lDisciplinas As List(Of DTODisciplina), sombreado As Boolean, comAverbamentos As Boolean, MencoesAgregadas As Boolean, MostraEstatistica As Boolean, ByVal dto As MyData, MostraCFPAuta As Boolean, comColunaFaltas As Boolean)
        Dim dt As DataTable
        If dto.Momento Is Nothing Then
            ' Period mode listing for total absences; it takes an extra True flag before the CF
            ' flag, which the standard listing does not.
            dt = (New InovarServices.EnsinoBasico.Impressao.EB013A_ComFaltasTotais).Listar(idTurma,
                         periodo,
                                 lDisciplinas,
                                 dto.MyApp.Config.NumPautaTurmaProcesso,
                                 dto.MyApp.Config.TotalAulasFaltasPorPeriodo,
                                 dto.MySession.AnoLectivo.Inteiro,
                            UtilsNewLayout.DaListaDatasPeriodosIntercalares(idTurma),
                                 dto.MyApp.Config.OrdenarPautaAlfabeticamente, True, MostraCFPAuta)
        Else
            ' Semester listing with both trailing flags True, which is the only difference from
            ' the call in ImprimeMapa013.
            dt = InovarServices.Semestres.Relatorios.EB013.ListarA(idTurma, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, MostraCFPAuta, dto.Momento, True, True)
        End If

        Dim UtilService = New InovarServices.GLOBAL_.UtilService
        Dim idNivelEnsino = (New InovarServices.EnsinoBasico.CurriculosService).DaIDNivelEnsinoPelaTurma(idTurma)
        Dim lNotasAvaliacao_Qualitativa = (New InovarServices.EnsinoBasico.CurriculosService).DaListaNotasAvaliacaoQualitativa(ApplicationHelper.GetFromApplication.Escola.ID, idNivelEnsino, True, False)
        Dim lNotasAvaliacao_Quantitativa = (From x In lNotasAvaliacao_Qualitativa
                                            Where x.Activo = True And
                                                x.Valor <> "I" And x.Valor <> "S" And x.Valor <> "B" And
                                                 x.Valor <> "MB").ToList


        ' Stops before Rows(0) is read and before any page is built when the class has no rows.
        If dt.Rows.Count = 0 Then
            Return
        End If


        Dim TurmaService = New InovarServices.EnsinoBasico.TurmaService
        Dim EscolaService = New InovarServices.GLOBAL_.EscolaService
        Dim TurmaService_NewLayout = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim UtilsService As New InovarServices.GLOBAL_.UtilService
        Dim legenda As String = EB013.BuildLegendaEB013(dt, comColunaFaltas, True)
        Dim alinea = dt.Rows(0).Try("LegendaAlinea")

        Dim ddd = dto.GetFooterDataPautaFrequencia(idTurma)

        Dim dict As New Dictionary(Of String, Object)
        Dim dtNiveis As DataTable = New DataTable
        If dto.Estatistica Then
            Dim estatisticaAndDictionary = InovarServices.EnsinoBasico.Impressao.EB013.GetEstatisticaAndFillDictionary(dt, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta, MencoesAgregadas, lNotasAvaliacao_Quantitativa)
            dict = estatisticaAndDictionary.DictionaryPosNeg
            dtNiveis = estatisticaAndDictionary.DTNiveis
        End If

        Dim positivasenegativas As New Relatorios.Alunos.EB013_interface.Percentagem
        UtilService.SetValuesOfDictionaryTo(dict, positivasenegativas)

        Dim concatrodapes = ""
        If legenda <> "" Then concatrodapes &= "Legenda: " & legenda
        If alinea <> "" Then concatrodapes &= vbNewLine & "Alineas: " & alinea
        Dim periodoString As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Momento, periodo)

        If comColunaFaltas Then
            ' Note the argument order after ddd.DT: this constructor receives OrgaoGestao before
            ' TituloDocente, the reverse of the other report calls.
            Dim rpt_A As New Relatorios.Alunos.EB059_ComFaltasTotais(Me.NomeReduzidoRelatorio,
                                                     dto.MySession.AnoLectivo.Texto,
                                                     TurmaService.DaDesignacaoTurma(idTurma),
                                                     EscolaService.DaNomeEscolaPelaTurma(idTurma),
                                                     TurmaService.DaNomeAnoTurma(idTurma), periodoString, concatrodapes, ddd.DT, ddd.OrgaoGestao, ddd.TituloDocente, sombreado, ddd.EscondeDiretor, ddd.EscondeDT, ddd.EscondeData, Not comAverbamentos, ddd.NomeOrgaoGestao,
                                                     MencoesAgregadas,
                                                     MostraEstatistica, True, ddd.MostraLogoFSE)

            Dim dictNota As New Dictionary(Of String, Object)

            For i As Integer = 1 To lDisciplinas.Count
                dictNota("Disc" & i) = lDisciplinas(i - 1).NomeReduzido
            Next
            Dim x As New Relatorios.Alunos.EB013_interface.Formula.Nota
            UtilService.SetValuesOfDictionaryTo(dictNota, x)

            rpt_A.AddSource(dt)
            rpt_A.AddSubRow(positivasenegativas)           'positivasenegativas
            rpt_A.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            rpt_A.SetCabecalhoDaTabela(x)

            rpt_A.SetToReport()
            Me.AddPage(rpt_A, Me._tipo, dto.PrePrintConfis.ExcelComRodape)
        Else
            ' Without the absences column this layout uses the same EB059_SemFaltas report as the
            ' standard layout, so the two differ here only in their data.
            Dim rpt_A As New Relatorios.Alunos.EB059_SemFaltas(Me.NomeReduzidoRelatorio,
                                                     dto.MySession.AnoLectivo.Texto,
                                                     TurmaService.DaDesignacaoTurma(idTurma),
                                                     EscolaService.DaNomeEscolaPelaTurma(idTurma),
                                                     TurmaService.DaNomeAnoTurma(idTurma), periodoString, concatrodapes, ddd.DT, ddd.TituloDocente, ddd.OrgaoGestao, sombreado, ddd.EscondeDiretor, ddd.EscondeDT, ddd.EscondeData, Not comAverbamentos, ddd.NomeOrgaoGestao,
                                                     MencoesAgregadas,
                                                     MostraEstatistica, True, ddd.MostraLogoFSE)

            Dim dictNota As New Dictionary(Of String, Object)

            For i As Integer = 1 To lDisciplinas.Count
                dictNota("Disc" & i) = lDisciplinas(i - 1).NomeReduzido
            Next
            Dim x As New Relatorios.Alunos.EB013_interface.Formula.Nota
            UtilService.SetValuesOfDictionaryTo(dictNota, x)

            rpt_A.AddSource(dt)
            rpt_A.AddSubRow(positivasenegativas)           'positivasenegativas
            rpt_A.AddSubNivelRows(dtNiveis.ToTypedList(Of Relatorios.Alunos.EB013_interface.Nivel))
            rpt_A.SetCabecalhoDaTabela(x)

            rpt_A.SetToReport()
            Me.AddPage(rpt_A, Me._tipo, dto.PrePrintConfis.ExcelComRodape)
        End If

    End Sub

#End Region

    ''' <summary>
    ''' Carries the dialog's choices for one print run; Imprime builds one instance and the page
    ''' builders read Estatistica, Momento and PrePrintConfis from it.
    ''' </summary>
    Public Class MyData
        Inherits DTOReport

        Private _Estatistica As Boolean
        Public Property Estatistica As Boolean
            Get
                Return _Estatistica
            End Get
            Set(value As Boolean)
                _Estatistica = value
            End Set
        End Property

        Private _Trancado As Boolean
        Public Property Trancado As Boolean
            Get
                Return _Trancado
            End Get
            Set(value As Boolean)
                _Trancado = value
            End Set
        End Property

        Private _Periodo As Integer
        Public Property Periodo As Integer
            Get
                Return _Periodo
            End Get
            Set(value As Integer)
                _Periodo = value
            End Set
        End Property

        Private _ComAverbamento As Boolean
        Public Property ComAverbamento As Boolean
            Get
                Return _ComAverbamento
            End Get
            Set(value As Boolean)
                _ComAverbamento = value
            End Set
        End Property

        ''' <summary>
        ''' Classes from the selection list; it may be empty, in which case PK_Turma is the class
        ''' printed.
        ''' </summary>
        Private _PKs_Turma As List(Of Integer)
        Public Property PKs_Turma As List(Of Integer)
            Get
                Return _PKs_Turma
            End Get
            Set(value As List(Of Integer))
                _PKs_Turma = value
            End Set
        End Property

        Private _PK_Turma As Integer
        Public Property PK_Turma As Integer
            Get
                Return _PK_Turma
            End Get
            Set(value As Integer)
                _PK_Turma = value
            End Set
        End Property

        Private _NomeAbreviado As Boolean
        Public Property NomeAbreviado As Boolean
            Get
                Return _NomeAbreviado
            End Get
            Set(value As Boolean)
                _NomeAbreviado = value
            End Set
        End Property

        ''' <summary>
        ''' Nothing selects period mode, using interim dates; any value selects the semester listing
        ''' and semester period naming.
        ''' </summary>
        Public Property Momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo

        ''' <summary>
        ''' Takes every field except PrePrintConfis, which the caller sets right after construction.
        ''' </summary>
        Public Sub New(estatistica As Boolean, trancado As Boolean, pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, nomeAbreviado As Boolean, comAverbamento As Boolean, momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo)

            Me.Estatistica = estatistica
            Me.Trancado = trancado
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.NomeAbreviado = nomeAbreviado
            Me.ComAverbamento = comAverbamento
            Me.Momento = momento
        End Sub
    End Class


End Class
