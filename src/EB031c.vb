' Prints an evaluation sheet for one class or for several selected classes. A click runs the
' parameterless Print, which checks that the session has a class selected and then opens the
' pre-print options dialog. The dialog's callback, Imprime, builds an EB031.MyData and starts an
' asynchronous task. In that task JoinPages renders and adds the pages, then PrintIt publishes
' them and keeps the returned bytes. Each class's subjects are split into sheets of at most
' twelve, and each sheet's rows come from a semester or a term data source, depending on whether a
' Momento was chosen.
Imports InovarServices.EnsinoBasico
Imports RenderTools

Public Class EB031c
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Properties"

    ''' <summary>
    ''' Starts True and is overwritten only by Print(send); PrintIt hands it to PublishWithFileName.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by PublishWithFileName in PrintIt, so it stays Nothing until a
    ''' print task has reached PrintIt.
    ''' </summary>
    Private _pdf As Byte()

    ''' <summary>
    ''' Written only through the ComSombreado setter and passed to every report built in
    ''' ImprimeMapa031Final.
    ''' </summary>
    Private _ComSombreado As Boolean

#End Region

#Region "Constructor"

    Public Sub New()
        MyBase.New()

        ' The caption combines the base ToString with the code "EB031c"; subclasses overwrite it
        ' after this constructor runs.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString, "EB031c")
        ButtonToolTip = "Pauta de avaliação (colunas distintas para notas e alíneas)"

        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on every read; it also serves as the report title and as
            ' the published file name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), MyBase.ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.PreEsc, NivelEnsino.EB1, NivelEnsino.EB23, NivelEnsino.EBSupl_EFA, NivelEnsino.CTeSP, NivelEnsino.CEB, NivelEnsino.CEI_CEF}
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag first so that PrintIt, which runs later, publishes with it, then follows the
    ''' same path as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first set to False, so only Turma and Turmas end up
            ' True.
            Dim needs As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each objNeed As Int32 In [Enum].GetValues(GetType(ReportDataNeeded))
                needs(objNeed) = False
            Next
            needs(ReportDataNeeded.Turma) = True
            needs(ReportDataNeeded.Turmas) = True
            Return needs
        End Get
    End Property

    Public WriteOnly Property ComSombreado As Boolean
        Set(value As Boolean)
            _ComSombreado = value
        End Set
    End Property

    Private Sub Print()

        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))

        Dim mySession = SessionHelper.GetFromSession()

        ' Warns only when there is neither a single class (FK_Turma 0) nor any entry in Turmas;
        ' either one is enough to continue.
        If mySession.Report.FK_Turma = 0 AndAlso mySession.Report.Turmas.Count = 0 Then

            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)

        Else

            ' The first option is Momentos when the school uses semesters in the current school
            ' year, otherwise Periodo; ComAverbamento is the only option given an argument (True).
            PrePrint.Open(AddressOf Imprime, _
                             If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(mySession.AnoLectivo.Inteiro),
                                Tuple.Create(PrePrint.Opcao.Momentos, New Object() {}),
                                Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})),
                          Tuple.Create(PrePrint.Opcao.Estatistica, New Object() {}),
                          Tuple.Create(PrePrint.Opcao.Trancado, New Object() {}),
                          Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.FormatoNomeAluno, New Object() {}),
                         Tuple.Create(PrePrint.Opcao.ComAverbamento, New Object() {True}),
                         Tuple.Create(PrePrint.Opcao.MostraFaltas, New Object() {}))

        End If

    End Sub

    Private Sub Imprime(param As PrePrintDTO)

        Dim mySession = SessionHelper.GetFromSession()

        ' Both the keys of Turmas (as PKs_Turma) and the single FK_Turma are passed, and JoinPages
        ' decides which one to render.
        Dim dto As New EB031.MyData(param.Estatistica, param.Trancado, mySession.Report.Turmas.Keys.ToList, mySession.Report.FK_Turma, param.Periodo, param.FormatoNomeAluno, param.ComAverbamentos, param.MostraFaltasPautas, param.ImprimirNotasInternas, param.Momento)
        dto.PrePrintConfis = param
        dto.Formato = param.Formato

        Dim task = New ASyncTask(300)
        ' JoinPages gets dto and PrintIt gets the dialog parameters, so pages are added before the
        ' publish step reads them.
        task.Run(AddressOf JoinPages, dto, AddressOf PrintIt, param)

    End Sub

    Private Sub JoinPages(param As Object)

        Dim dto = CType(param, EB031.MyData)

        ' A nonzero count converts to True, so the list takes precedence over the single class
        ' whenever it has entries.
        If dto.PKs_Turma.Count Then

            For Each xx In dto.PKs_Turma
                ' PK_Turma is overwritten on each pass, so every ImprimeMapa031 call reads the
                ' class of the current iteration.
                dto.PK_Turma = xx
                ImprimeMapa031(dto)
            Next

        Else
            ImprimeMapa031(dto)
        End If

    End Sub

    Private Sub PrintIt(param As Object)

        Dim dto = CType(param, PrePrintDTO)

        _pdf = PublishWithFileName(_send, dto, NomeReduzidoRelatorio)

    End Sub

    Private Sub ImprimeMapa031(dto As EB031.MyData)
        ' Número máximo de disciplinas em cada pauta:
        Const LimiteMaximoDisciplinasPorPauta As Int32 = 12

        ' Holding the subjects in a stack lets each Pop call below take the next group for one
        ' sheet.
        Dim lDisciplinas = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack()

        For Each disc In lDisciplinas
            ' Spaces are stripped from the abbreviations because they become column headers.
            disc.Abreviatura = UtilService.RemoveEspacosDisciplina(disc.Abreviatura)
        Next

        ' Example: 25 subjects give Ceiling(25 / 12) = 3 sheets; with no subjects the loop does
        ' not run and nothing is printed.
        Dim nPautas = Math.Ceiling(lDisciplinas.Count() / LimiteMaximoDisciplinasPorPauta)

        For i = 1 To nPautas
            ImprimeMapa031Final(lDisciplinas.Pop(LimiteMaximoDisciplinasPorPauta), dto)
        Next
    End Sub

    Private Sub ImprimeMapa031Final(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As EB031.MyData)
        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Momento, dto.Periodo)
        Dim ds = GetDataSource(lDisciplinas, dto)
        ' A group with no rows adds no page; the lookups below also need at least one row, because
        ' they read row 0.
        If ds.Rows.Count = 0 Then Return

        Dim _ServiceEscola As New InovarServices.GLOBAL_.EscolaService
        Dim _service As New TurmaService()

        ' Fixed abbreviations come first, followed by the grade legend taken from the first data
        ' row.
        Dim legenda As String = "FJ » Faltas Justificadas; FI » Faltas Injustificadas; CF » Classificação Final; AL » Alínea; " & ds.Rows(0)("LegendaNotas")
        Dim aliineas As String = ds.Rows(0)("Alineas")

        Dim observacoes = TurmaServiceNovoLayout.GetObservacoesTurma(dto.PK_Turma, dto.Periodo, dto.Momento)

        Dim FooterDTO = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        ' The inverted MostrarCFNaPauta setting is passed here, and "--" when the sheet is locked,
        ' otherwise an empty string.
        Dim report As New Relatorios.Alunos.EB031_PautaFrequencia_cAlinea(NomeReduzidoRelatorio,
                                                      dto.MySession.AnoLectivo.Texto,
                                                      _service.DaNomeAnoTurma(dto.PK_Turma),
                                                      _ServiceEscola.DaNomeEscolaPelaTurma(dto.PK_Turma),
                                                      nomePeriodo,
                                                      _service.DaDesignacaoTurma(dto.PK_Turma),
                                                      legenda,
                                                      FooterDTO.TituloSecretario, FooterDTO.Secretario, FooterDTO.DT, FooterDTO.TituloDocente, FooterDTO.NomeOrgaoGestao, FooterDTO.OrgaoGestao,
                                                      dto.Estatistica,
                                                      Not dto.MyApp.Config.MostrarCFNaPauta,
                                                      FooterDTO.EscondeData, FooterDTO.EscondeDiretor, FooterDTO.EscondeDT, FooterDTO.EscondeSecretario, If(dto.Trancado, "--", ""), _ComSombreado,
                                                      aliineas, observacoes,
                                                      FooterDTO.MostraLogoFSE, dto.MostraFaltasPautas)

        Dim dictCabDisciplinas As New Dictionary(Of String, Object)
        Dim dictNivelDisciplina As New Dictionary(Of String, Object)

        ' Header keys are 1-based: for example, the third subject of the group (index 2) fills
        ' Disc3doCabecalho.
        For z = 1 To lDisciplinas.Count
            dictCabDisciplinas("Disc{0}doCabecalho".FormatWith(z)) = lDisciplinas.ElementAtOrDefault(z - 1).Abreviatura
        Next

        ' Only with statistics do the percentage dictionary and the level sub-source get filled;
        ' otherwise the percentage formula receives an empty dictionary.
        If dto.Estatistica Then
            Dim statistics = Impressao.EB031.GetEstatisticaAndFillDictionary(ds, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta)
            dictNivelDisciplina = statistics.DictionaryPosNeg

            report.AddSubNivelSource(statistics.DTNiveis)
        End If

        Dim util As New InovarServices.GLOBAL_.UtilService

        Dim myNum As New Relatorios.Alunos.EB031_PautaFrequencia_cAlinea.Formula.Nota
        Dim myPer As New Relatorios.Alunos.EB031_PautaFrequencia_cAlinea.Formula.Percentagem
        ' Header abbreviations go into the Nota formula object and percentages into Percentagem,
        ' which become the table header and the sub-row.
        util.SetValuesOfDictionaryTo(dictCabDisciplinas, myNum)
        util.SetValuesOfDictionaryTo(dictNivelDisciplina, myPer)

        report.AddSource(ds)
        report.AddSubRow(myPer)
        report.SetCabecalhoDaTabela(myNum)

        ' Called after every source and formula has been attached; AddPage then appends the page
        ' in the chosen format, with the Excel footer option.
        report.SetToReport()

        AddPage(report, dto.Formato, dto.PrePrintConfis.ExcelComRodape)

    End Sub

    Private Function GetDataSource(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As EB031.MyData) As DataTable
        ' A null Momento means the dialog offered periods instead of moments, so the term source
        ' is used.
        If dto.Momento Is Nothing Then
            Return GetDataSource_Periodos(lDisciplinas, dto)
        End If

        Return GetDataSource_Semestres(lDisciplinas, dto)
    End Function

    Private Function GetDataSource_Semestres(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As EB031.MyData) As DataTable
        Return InovarServices.Semestres.Relatorios.EB031.Listar(
            dto.PK_Turma, dto.Momento,
            lDisciplinas,
            dto.MyApp.Config.NumPautaTurmaProcesso,
            dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente,
            dto.Trancado, dto.MyApp.Escola.Acores, True, dto.FormatoNome, dto.ComAverbamento, False, Not dto.MyApp.Config.MostrarCFNaPauta
        )
    End Function

    Private Function GetDataSource_Periodos(lDisciplinas As IEnumerable(Of InovarServices.DALDTOs.DTODisciplinasTurma), dto As EB031.MyData) As DataTable
        Dim source As DataTable = Nothing
        ' Date limits for the period are derived from the class's period dates and the configured
        ' total-classes setting.
        Dim helper = Impressao.Helper.BuildDatasPeriodos(dto.Periodo, dto.DaListaDatasPeriodos(dto.PK_Turma), dto.MyApp.Config.TotalAulasFaltasPorPeriodo)
        ' The setting chooses the listing: EB031 when the final grade is shown,
        ' EB031_ComFaltasTotais otherwise.
        If dto.MyApp.Config.MostrarCFNaPauta Then
            source = New Impressao.EB031().Listar(dto.PK_Turma, dto.Periodo,
                                                  helper.DataInicioPeriodo, helper.DataInicio, helper.DataTermo, helper.DataMaxSituacaoEF,
                                                  lDisciplinas,
                                                  dto.MyApp.Config.NumPautaTurmaProcesso,
                                                  dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                  dto.Trancado, dto.MyApp.Escola.Acores, True, dto.FormatoNome, dto.ComAverbamento, False)

        Else
            source = New Impressao.EB031_ComFaltasTotais().Listar(dto.PK_Turma, dto.Periodo,
                                                      helper.DataInicioPeriodo, helper.DataInicio, helper.DataTermo, helper.DataMaxSituacaoEF,
                                                      lDisciplinas,
                                                      dto.MyApp.Config.NumPautaTurmaProcesso,
                                                      dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente,
                                                      dto.Trancado, dto.MyApp.Escola.Acores, True, dto.FormatoNome, dto.ComAverbamento)

        End If

        Return source
    End Function

End Class
