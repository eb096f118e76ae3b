' Builds the class attendance sheet ("Pauta de frequência") for upper secondary classes and
' publishes it as a report button. A click runs Print, which checks that a class is selected and
' opens the pre-print options dialog with Imprime as its callback. Imprime copies the chosen
' options into instance fields, then runs ImprimeMapa003 for each selected class. That method
' splits the class's disciplines into fixed-size pages and hands each page through GeraRelatorio
' and ImprimeReport. ImprimeReport fetches the grade table, and GetRPT turns it into a filled
' report page. Finally, Publish turns the accumulated pages into the bytes exposed by PDF.
Imports InovarServices
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarServices.GLOBAL_
Imports Relatorios.Alunos.S003
Imports InovarServices.EnsinoSecundario
Imports Relatorios.Common
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions

Public Class S03
  Inherits ButtonTelerik
  Implements IAmReportButton

#Region "CTOR"
  ''' <summary>
  ''' When True, Publish is asked to send the result. The parameterless Print path keeps this value,
  ''' and Print(send) overwrites it before printing.
  ''' </summary>
  Private _send As Boolean = True
  ''' <summary>
  ''' Filled only at the end of Imprime, so PDF stays Nothing until a print has completed.
  ''' </summary>
  Private _pdf() As Byte
  Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Get
      Return _pdf
    End Get
  End Property

  Public Sub New()
    MyBase.New
    ' The same helper is applied again in NomeReduzidoRelatorio, this time to ButtonText.
    Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "S03")
    Me.ButtonToolTip = "Pauta de frequência"
    Me.SetActionToPrintClick(New Action(AddressOf Print))
  End Sub

#End Region

  Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
    Get
      Return ButtonToolTip
    End Get
  End Property

  Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
    Get
      Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
    End Get
  End Property

  ''' <summary>
  ''' Entry point for callers outside the button. It sets the send flag, then runs the same
  ''' validation and options dialog as a click.
  ''' </summary>
  Public Sub Print(send As Boolean) Implements IAmReportButton.Print
    _send = send
    Print()
  End Sub

  Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
    Get
      Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
    End Get
  End Property

  ''' <summary>
  ''' Returns a fresh dictionary on each read, with every ReportDataNeeded value present. All
  ''' entries are False except Turma and Turmas.
  ''' </summary>
  Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
    Get
      Dim Ndat = New Dictionary(Of ReportDataNeeded, Boolean)()
      For Each el In [Enum].GetValues(GetType(ReportDataNeeded))
        Ndat(el) = False
      Next
      Ndat(ReportDataNeeded.Turma) = True
      Ndat(ReportDataNeeded.Turmas) = True
      Return Ndat
    End Get
  End Property

#Region "Opções da Pré Impressão"
  ''' <summary>
  ''' Set from the pre-print dialog in Imprime and read in GeraRelatorio for every page.
  ''' </summary>
  Private _sombreado As Boolean = False
#End Region

#Region "propriedades"

  ''' <summary>
  ''' Switches to 8 disciplines per page instead of 10. It also selects the ImprimirMapa003L query
  ''' and the "Alineas" report variants.
  ''' </summary>
  Protected Property ComAlineas As Boolean = False
#End Region

  ''' <summary>
  ''' The first slot starts as Data but is always replaced. Schools that use semesters get the
  ''' Momento selector, and all others get Periodos. This lets ImprimeReport later tell the two
  ''' schemes apart by whether the chosen momento is Nothing.
  ''' </summary>
  Protected Overridable Function GetOptions(ByVal anoLetivo As Integer) As PrePrint.Opcao()

    Dim opts = {PrePrint.Opcao.Data, PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.Estatistica, PrePrint.Opcao.FormatoNomeAluno, PrePrint.Opcao.Trancado, PrePrint.Opcao.MostraLinhas, PrePrint.Opcao.MostraFaltas, PrePrint.Opcao.ComAverbamento, PrePrint.Opcao.Sombreado}
    opts(0) = If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(anoLetivo), PrePrint.Opcao.Momento, PrePrint.Opcao.Periodos)

    Return opts
  End Function

#Region "Impressão"
  Private Sub Print()

    Dim mySession = SessionHelper.GetFromSession()
    ' A list of several classes counts as a selection even when no single class key is set.
    If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then
      MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
      Exit Sub
    End If
    ' Nothing is printed here. Imprime runs only when the user confirms the dialog.
    PrePrint.Open(AddressOf Imprime, GetOptions(mySession.AnoLectivo.Inteiro))
  End Sub

  Private _estatistica As Boolean
  Private _tipo As InovarMais.Core.Shared.DownloadContentType

  Private _periodo As Integer
  Private _trancado As Boolean

  Private _comAverb As Boolean = False

  ''' <summary>
  ''' These fields hold the dialog choices because ImprimeReport reads them instead of taking them
  ''' as parameters. They must be set before any ImprimeMapa003 call.
  ''' </summary>
  Private Sub Imprime(dto As PrePrintDTO)
    _estatistica = dto.Estatistica
    _tipo = dto.Formato
    _periodo = dto.Periodo '= 0 para Anual ; = 1,2,3 para Trimestral ; = 4 para MapasfixoEscola ; = 5 para Mapas Fixo Retido da Turma ; = 7 para T1 ; = 8 para T2 ; = 9 para T3
    _trancado = dto.Trancado
    _sombreado = dto.Sombreado
    _comAverb = dto.ComAverbamentos
    Me.Cursor = Cursors.WaitCursor
    Dim session = SessionHelper.GetFromSession()
    ' When several classes are selected, the single FK_Turma is ignored. All pages from all
    ' classes go into one Publish call.
    If session.Report.Turmas.Count > 0 Then
      For Each elem In session.Report.Turmas
        ImprimeMapa003(elem.Key, dto.FormatoNomeAluno, dto.MostraLinhas, dto.MostraFaltasPautas, dto.Momento, Me.ComAlineas, dto.ExcelComRodape)
      Next
    Else
      ImprimeMapa003(session.Report.FK_Turma, dto.FormatoNomeAluno, dto.MostraLinhas, dto.MostraFaltasPautas, dto.Momento, Me.ComAlineas, dto.ExcelComRodape)
    End If

    _pdf = Publish(_send, dto)
    Me.Cursor = Cursors.Default
  End Sub

#End Region


#Region "Métodos Subs e Functions"
  ''' <summary>
  ''' Each chunk becomes its own page, so a class with many disciplines produces several pages for
  ''' the same students.
  ''' </summary>
  Private Sub ImprimeMapa003(pkTurma As Integer, formatoNome As FormatoNomeAluno, mostraLinhas As Boolean, mostraFaltas As Boolean, momento As IdentOrmModel.OrganizacaoPeriodo, comAlineas As Boolean, excelComRodape As Boolean)
    Me.Cursor = Cursors.WaitCursor

    Dim lDiscp = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
    ' Blank discipline entry used to pad every page to a full row count. The report therefore
    ' always gets exactly maximoLinhasPorPagina disciplines.
    Dim vazia As DALDTOs.DTODisciplinasTurma = New DALDTOs.DTODisciplinasTurma(0, 0, 0, 0, 0, "", "", 0, "", 0, 0, 0, False, "", 0, False, 0, 0)
    Dim maximoLinhasPorPagina As Integer = If(comAlineas, 8, 10)
    ' A short list is padded in place to exactly the maximum. For example, 6 disciplines without
    ' alineas get 4 blanks.
    If lDiscp.Count <= maximoLinhasPorPagina Then
      For i = lDiscp.Count To maximoLinhasPorPagina - 1
        lDiscp.Add(vazia)
      Next
      GeraRelatorio(lDiscp, pkTurma, formatoNome, mostraLinhas, mostraFaltas, momento, excelComRodape)
    Else
      ' Number of pages, rounded up. For example, 23 disciplines at 10 per page gives ceiling(2.3)
      ' = 3 pages: 10 and 10, then 3 real entries plus 7 blanks.
      Dim listas = CInt(Math.Ceiling(lDiscp.Count / maximoLinhasPorPagina))
      For j = 1 To listas
        Dim listaTemp As New List(Of DALDTOs.DTODisciplinasTurma)
        For i = 0 To maximoLinhasPorPagina - 1
          ' Once lDiscp is empty, indexing element 0 throws. The catch turns that into padding for
          ' the last page. This loop also empties the service's list as it goes.
          Try
            listaTemp.Add(lDiscp(0))
            lDiscp.RemoveAt(0)
          Catch ex As Exception
            listaTemp.Add(vazia)
          End Try
        Next
        GeraRelatorio(listaTemp, pkTurma, formatoNome, mostraLinhas, mostraFaltas, momento, excelComRodape)
      Next

    End If
  End Sub

  Private Sub GeraRelatorio(lDiscp As List(Of DALDTOs.DTODisciplinasTurma), pkTurma As Integer, formatoNome As FormatoNomeAluno, mostraLinhas As Boolean, mostraFaltas As Boolean, momento As IdentOrmModel.OrganizacaoPeriodo, excelComRodape As Boolean)
    ImprimeReport(lDiscp, pkTurma, formatoNome, mostraLinhas, mostraFaltas, _sombreado, _estatistica, Me.ComAlineas, momento, excelComRodape)
  End Sub

  ''' <summary>
  ''' Produces at most one report page for the given class and discipline chunk.
  ''' </summary>
  Private Sub ImprimeReport(lDiscp As List(Of DALDTOs.DTODisciplinasTurma), idTurma As Integer, formatoNome As FormatoNomeAluno, mostraLinhas As Boolean, mostraFaltas As Boolean, comSombreado As Boolean, mostraEstatistica As Boolean, comAlineas As Boolean, momento As IdentOrmModel.OrganizacaoPeriodo, excelComRodape As Boolean)
    Dim turma = New DALENSINOBASICO.Turma(idTurma)
    Dim ano = New DALIDENT.NomeAnoEscolar(turma.Fk_Ano)
    Dim app = ApplicationHelper.GetFromApplication()
    Dim session = SessionHelper.GetFromSession()
    Dim idEscola = app.Escola.ID
    Dim nomeCurso = New InovarServices.EnsinoBasico.CurriculosService().DaNomeCursoDaTurma(turma.Pk_Turma)
    Dim tabela As DataTable = Nothing

    ' A non-Nothing momento means the school works in semesters and uses the semester query.
    ' Otherwise the classic period number in _periodo drives the date range.
    If momento IsNot Nothing Then
      tabela = InovarServices.Semestres.Relatorios.S03.Listar(idTurma, lDiscp, app.Config.NumPautaTurmaProcesso, session.AnoLectivo.Inteiro, app.Config.OrdenarPautaAlfabeticamente, False, formatoNome, _trancado, _comAverb, comAlineas, momento)
    Else
      Dim periodos = InovarServices.EnsinoBasico.Impressao.Helper.BuildDatasPeriodos(_periodo, UtilsNewLayout.DaListaDatasPeriodos(), app.Config.TotalAulasFaltasPorPeriodo)
      If comAlineas Then
        tabela = New ImpressoesService().ImprimirMapa003L(idTurma, _periodo, periodos.DataInicio, periodos.DataTermo, periodos.DataMaxSituacaoEF, lDiscp, app.Config.NumPautaTurmaProcesso, session.AnoLectivo.Inteiro, app.Config.OrdenarPautaAlfabeticamente, False, _comAverb, formatoNome, _trancado)
      Else
        tabela = New ImpressoesService().ImprimirMapa003(idTurma, _periodo, periodos.DataInicio, periodos.DataTermo, periodos.DataMaxSituacaoEF, lDiscp, app.Config.NumPautaTurmaProcesso, session.AnoLectivo.Inteiro, app.Config.OrdenarPautaAlfabeticamente, False, formatoNome, _trancado, _comAverb)
      End If
    End If

    ' An empty table adds no page for this chunk. The other chunks and classes still print.
    If tabela.Rows.Count = 0 Then
      Exit Sub
    End If
    Dim dto = New DTOReport
    ' The grade legend is taken from the first row only, on the assumption that every row carries
    ' the same value.
    Dim legenda = CStr(tabela.Rows(0)("LegendaNotas"))

    ' This class always asks for a non-final type, so the result is naoFinalAlineas or naoefinal
    ' depending on comAlineas.
    Dim tipo = GetTipoReport(comAlineas, False, False)
    Dim rpt = GetRPT(tabela, lDiscp, comSombreado, mostraLinhas, mostraEstatistica, dto, _periodo, momento, idTurma, turma, ano, legenda, tipo, Me.ButtonText, mostraFaltas)

    Me.AddPage(rpt, _tipo, excelComRodape)
  End Sub
  ''' <summary>
  ''' Builds one report page from the grade table. Discipline k of lDisciplinas matches the columns
  ''' ending in k, such as CF3 and FI3 for the third entry. Padding entries therefore also produce
  ''' keys, read from whatever columns exist for that index.
  ''' </summary>
  Friend Shared Function GetRPT(dt As DataTable, lDisciplinas As List(Of DALDTOs.DTODisciplinasTurma), comSombreado As Boolean, mostraLinhas As Boolean, comEstatistica As Boolean, dto As DTOReport, periodoClassico As Integer, momento As IdentOrmModel.OrganizacaoPeriodo, idTurma As Integer, turma As DALENSINOBASICO.Turma, ano As DALIDENT.NomeAnoEscolar, legenda As String, tipo As TipoRelatorio, idRelatorio As String, mostraFaltas As Boolean) As Global.Relatorios.Alunos.S003.Relatorio
    ' Runs before any row is read, so the show-absences choice is applied to the table itself.
    ImpressoesService.S03_CheckAndClearFaltasDatatable(mostraFaltas, dt)
    Dim footerData = dto.GetFooterDataPautaFrequencia(idTurma)
    Dim rpt = New Global.Relatorios.Alunos.S003.Relatorio(tipo, footerData.MostraLogoFSE)
    Dim curso As DALDTOs.DTOCursoTurma = (New InovarServices.EnsinoBasico.CurriculosService).DaCursoDaTurma(turma.Pk_Turma)
    Dim c As New DALENSINOBASICO.Curso(curso.PK_Curso)
    Dim nomeCurso As String = (New InovarServices.EnsinoBasico.CurriculosService).DaNomeCurso(c)
    Dim tpProva = ""
    ' The test-type text is set only for the two paraFinal types. For every other type, each row
    ' gets an empty TxtProva. Courses whose internal code is in the fixed list get "PAT", and all
    ' others get "PAA".
    If tipo = TipoRelatorio.paraFinalComAlineas OrElse tipo = TipoRelatorio.paraFinalSemAlineas Then
      If c.Codigo_Interno.IsIn({204, 205, 206, 207, 208, 209, 210, 211, 212, 213, 387, 388, 478, 479, 488, 489, 490, 491, 492, 493, 494, 495, 496, 497, 498, 499, 500, 501, 502, 503, 504, 505, 506, 507, 508, 509, 510, 623, 624, 629, 659}) Then
        tpProva = "PAT"
      Else
        tpProva = "PAA"
      End If
    End If
    Dim nomePeriodoSemestre = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(momento, periodoClassico)


    Dim obs = InovarServices.EnsinoBasico.TurmaServiceNovoLayout.GetObservacoesTurma(idTurma, periodoClassico, momento)
    Dim observacoesList As New List(Of String)
    ' Requires at least one row and an "Alineas" column. ImprimeReport only calls this after
    ' checking the row count.
    Dim legenda2 = CStr(dt.Rows(0)("Alineas"))
    If legenda2 <> "" Then
      observacoesList.Add(legenda2)
    End If
    If legenda <> "" Then
      observacoesList.Add(legenda)
    End If
    ' For example, alineas "a" and legend "b" give "a;b". Blank parts are skipped before joining
    ' with " - " to the class observations, so an empty obsGeral leaves only obs.
    Dim obsGeral = String.Join(";", observacoesList)
    Dim formula As New Formula With {
     .ComFaltas = mostraFaltas,
     .Ano = ano.Designacao,
     .AnoLetivo = dto.MySession.AnoLectivo.Texto,
      .ComSombreado = comSombreado,
     .Escola = New EscolaService().DaNomeEscolaPelaTurma(idTurma),
     .IDRelatorio = idRelatorio,
     .Legenda = String.Join(" - ", {obsGeral, obs}.Where(Function(x) Not String.IsNullOrWhiteSpace(x))),
     .MostraLinhas = mostraLinhas,
     .EsconderDT = footerData.EscondeDT,
      .EsconderSecretario = footerData.EscondeSecretario,
     .EsconderOrgaoGestao = footerData.EscondeDiretor,
     .EscondeData = footerData.EscondeData,
     .OrgaoGestao = footerData.OrgaoGestao,
     .DTNome = "O(A) Diretor(a) de Turma",
     .Secretario = footerData.TituloSecretario,
     .AssinaturaOrgaoGestao = footerData.NomeOrgaoGestao,
     .AssinaturaDT = footerData.DT,
     .AssinaturaSecretario = footerData.Secretario,
     .ListaDados = New List(Of Formula.Dados)}
    Dim svcGlobal As New UtilService()

    ' Column presence is tested only for discipline 1 and then assumed for every index. The
    ' report's CI keys are filled from CIF columns.
    Dim containsCiC = dt.Columns.Contains("CIF1")
    Dim containsAv = dt.Columns.Contains("AV1")
    Dim containsAl = dt.Columns.Contains("AL1")
    Dim containsPat = dt.Columns.Contains("PAT")
    For Each dRow As DataRow In dt.Rows
      Dim d As New Formula.Dados
      d.NMatricula = DataRows.Try(dRow, "Num_Matricula")
      d.Nome = DataRows.Try(dRow, "Nome")
      d.NProcesso = DataRows.Try(dRow, "Num_Processo")
      d.Averbamentos = DataRows.Try(dRow, "Averbamentos")
      d.TxtProva = tpProva

      If containsPat Then
        d.Pat = DataRows.Try(dRow, "PAT", 0)
      End If

      Dim valuesDict As New Dictionary(Of String, Object)
      ' Index id runs from 1 to match the column suffixes, while lDisciplinas is zero-based, hence
      ' id - 1.
      For id As Integer = 1 To lDisciplinas.Count
        Dim curDisc = lDisciplinas(id - 1)
        If containsCiC Then
          valuesDict("CI" & id) = DataRows.Try(dRow, "CIF" & id)
        End If

        If containsAv Then
          valuesDict("AV" & id) = DataRows.Try(dRow, "AV" & id)
        End If

        If containsAl Then
          valuesDict("AL" & id) = DataRows.Try(dRow, "AL" & id)
        End If

        valuesDict("CF" & id) = DataRows.Try(dRow, "CF" & id)
        valuesDict("Disc" & id) = curDisc.Abreviatura
        valuesDict("FI" & id) = DataRows.Try(dRow, "FI" & id)
        valuesDict("FJ" & id) = DataRows.Try(dRow, "FJ" & id)
        valuesDict("TipoFormacao" & id) = curDisc.Categoria
      Next
      ' UtilService.SetValuesOfDictionaryTo fills the row object d from the keyed values.
      svcGlobal.SetValuesOfDictionaryTo(valuesDict, d)

      formula.ListaDados.Add(d)
    Next

    formula.NomeCurso = nomeCurso
    formula.Periodo = nomePeriodoSemestre
    formula.Turma = turma.Designacao
    formula.MostraEstatistica = comEstatistica

    ' The statistics table gets, for each discipline, a "Disc{i}doCabecalho" column holding its
    ' abbreviation on every row. This lets each typed Nivel row carry the header text as well as
    ' the counts.
    If comEstatistica Then
      Dim dtNiveis = DaDTNiveis(dt, lDisciplinas.Count)
      For i = 1 To lDisciplinas.Count
        Dim column = dtNiveis.Columns.Add("Disc{0}doCabecalho".FormatWith(i))
        For Each r As DataRow In dtNiveis.Rows
          r(column) = lDisciplinas(i - 1).Abreviatura
        Next
      Next
      Dim niveis As List(Of Relatorios.Alunos.EB031.Formula.Nivel) = dtNiveis.ToTypedList(Of Relatorios.Alunos.EB031.Formula.Nivel)()
      formula.Niveis = niveis
    End If

    rpt.SetToReport(formula)

    Return rpt
  End Function

  ''' <summary>
  ''' Maps three flags to a report type. When final is False, only comAlineas matters. For example,
  ''' final True, eTecnologico False and comAlineas True gives paraFinalCienciasComAlineas.
  ''' </summary>
  Friend Shared Function GetTipoReport(comAlineas As Boolean, final As Boolean, eTecnologico As Boolean) As TipoRelatorio
    Dim tipoRelatorio As TipoRelatorio = TipoRelatorio.naoefinal
    If final Then
      If eTecnologico Then
        If comAlineas Then
          tipoRelatorio = TipoRelatorio.paraFinalComAlineas
        Else
          tipoRelatorio = TipoRelatorio.paraFinalSemAlineas
        End If
      Else
        If comAlineas Then
          tipoRelatorio = TipoRelatorio.paraFinalCienciasComAlineas
        Else
          tipoRelatorio = TipoRelatorio.paraFinalCienciasSemAlineas
        End If
      End If
    Else
      If comAlineas Then
        tipoRelatorio = TipoRelatorio.naoFinalAlineas
      Else
        tipoRelatorio = TipoRelatorio.naoefinal
      End If
    End If
    Return tipoRelatorio
  End Function

  ''' <summary>
  ''' Builds the statistics grid: a label column plus one string column per discipline. It has one
  ''' row per configured numeric interval, followed by three summary rows: negatives, positives and
  ''' percentage of negatives.
  ''' </summary>
  Private Shared Function DaDTNiveis(dt As DataTable, numDisciplinas As Integer) As DataTable
    Dim result = New DataTable()
    result.Columns.Add("Niveis", GetType(String))
    For i = 1 To numDisciplinas
      result.Columns.Add("Disc" & i, GetType(String))
    Next
    result.AcceptChanges()
    'make intervalo numerico
    Dim configgraficos = IntervalosNotasEstatisticaService.GetConfigGraficosSecundario(2)
    ' Each interval row counts, per discipline, the students whose final grade (CF column) is
    ' numeric and falls between the interval's Inicio and Fim. Non-numeric grades are never
    ' counted here.
    For Each interval In configgraficos
      Dim valores As New List(Of String)
      valores.Add("Entre " & interval.Inicio & " e " & interval.Fim)
      For i = 1 To numDisciplinas
        Dim sum = 0
        For Each dRow As DataRow In dt.Rows
          Dim curString = CStr(dRow("CF" & i))
          If IsNumeric(curString) AndAlso CInt(curString).Between(interval.Inicio, interval.Fim) Then
            sum += 1
          End If
        Next
        valores.Add(sum)
      Next
      result.Rows.Add(valores.ToArray())
    Next

    'End intervalo numerico
    'Make intervalo qualitativo
    Dim notasQualitativas = New InovarServices.EnsinoSecundario.CurriculosService().DaListaNotasQualitativasAvaliacao(ApplicationHelper.GetFromApplication().Escola.ID, 5, False)
    ' If several qualitative grades share a Valor, the last one in the list wins.
    Dim dicNotas = notasQualitativas.GroupBy(Function(x) x.Valor).ToDictionary(Function(x) x.Key, Function(x) x.Last)

    Dim lineNegativas As New List(Of String)
    Dim linePositivas As New List(Of String)
    Dim linePercentagem As New List(Of String)

    lineNegativas.Add("Total de Negativas")
    linePositivas.Add("Total de Positivas")
    linePercentagem.Add("Percentagem de Negativas")


    For i = 1 To numDisciplinas
      Dim key = "CF" & i
      Dim countPositivas = 0
      Dim countNegativas = 0
      Dim percentagemNegativa = "0%"
      Dim TotalLinhas = 0
      For Each dRow As DataRow In dt.Rows
        Dim curValue = dRow(key)

        ' A numeric grade above 9 is positive, so 10 counts as positive and 9 as negative. A
        ' non-numeric grade is counted only if it matches a known qualitative grade. Anything else
        ' is left out of the total.
        If IsNumeric(curValue) Then
          TotalLinhas += 1
          If CInt(curValue) > 9 Then
            countPositivas += 1
          Else
            countNegativas += 1
          End If
        Else
          If dicNotas.ContainsKey(CStr(curValue)) Then
            Dim notaQualitativa = dicNotas(CStr(curValue))
            TotalLinhas += 1
            If notaQualitativa.NotaPositiva Then
              countPositivas += 1
            Else
              countNegativas += 1
            End If
          End If
        End If
      Next

      ' The percentage is rounded to two decimals. For example, 3 negatives out of 8 graded rows
      ' gives 37.5%. With no graded rows, the text stays "0%".
      If TotalLinhas > 0 Then
        percentagemNegativa = CStr(Math.Round((countNegativas * 100) / TotalLinhas, 2)) & "%"
      End If
      lineNegativas.Add(countNegativas)
      linePositivas.Add(countPositivas)
      linePercentagem.Add(percentagemNegativa)
    Next

    result.Rows.Add(lineNegativas.ToArray)
    result.Rows.Add(linePositivas.ToArray)
    result.Rows.Add(linePercentagem.ToArray)

    result.AcceptChanges()

    Return result

  End Function
#End Region


End Class
