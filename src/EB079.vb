' Prints the class evaluation sheet for one or several turmas as a report button. A click, or
' Print(send), checks that a turma is selected and then opens the PrePrint dialog with the options
' from GetPrePrintOptions. The dialog calls Imprime with the chosen PrePrintDTO. Imprime fetches
' data tables for each turma, by momento when the dialog returned one and by period otherwise.
' Each non-empty table becomes a page added through AddPage, using the EB079a layout when
' FaltasRecuperadasParaOutraColuna is set and EB079 otherwise. The pages are published once, the
' bytes are kept for PDF, and EB079A is the same button with that flag on and a shorter option
' list.
Imports Relatorios.Alunos
Imports Telerik.Reporting.Processing
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data

Public Class EB079
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' _send is passed to PublishWithFileName. It starts True and only Print(send) changes it, so a
    ''' plain button click reuses whatever the last Print(send) stored.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Holds the published output of the last Imprime run. PDF returns Nothing until a run has
    ''' finished.
    ''' </summary>
    Dim _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' In EB079A this base constructor runs first, and the subclass constructor then replaces the
    ''' button text and turns FaltasRecuperadasParaOutraColuna on. The click action is bound to the
    ''' private parameterless Print, which leaves _send untouched.
    ''' </summary>
    Sub New()
        Me.FaltasRecuperadasParaOutraColuna = False
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB079")
        Me.ButtonToolTip = "Pauta de Avaliação"
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Built from the current ButtonText, so the EB079A text set in its constructor flows into the
    ''' report id and the published file name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores send before starting the same flow a click uses. The value is only read later, in
    ''' Imprime, when publishing after the dialog returns.
    ''' </summary>
    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only BasicoMaisSecundario is reported as a supported level.
            Return {Global.InovarServices.EnsinoBasico.NivelEnsino.BasicoMaisSecundario}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is first set to False so the dictionary has a key for each one.
    ''' Then only Turma and Turmas are switched on, which are the two session fields that Print and
    ''' Imprime read.
    ''' </summary>
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim tmpDict As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                tmpDict(val) = False
            Next
            tmpDict(ReportDataNeeded.Turma) = True
            tmpDict(ReportDataNeeded.Turmas) = True
            Return tmpDict
        End Get
    End Property

    ''' <summary>
    ''' Selects the EB079a layout over EB079, makes Imprime force ConsiderarFaltasRecuperadas on,
    ''' and is passed to both GetReport calls.
    ''' </summary>
    Public Property FaltasRecuperadasParaOutraColuna As Boolean

    Private Overloads Sub Print()
        Dim currentWebSession As SessionHelper = SessionHelper.GetFromSession()
        ' Nothing is printed unless a single turma (FK_Turma not 0) or a turma list is selected.
        ' With only the list filled, FK_Turma stays 0, and that 0 is what reaches
        ' GetPrePrintOptions.
        If currentWebSession.Report.FK_Turma = 0 AndAlso currentWebSession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' GetPrePrintOptions is overridable, so an EB079A button shows its own list. Imprime runs
        ' only as the dialog's callback.
        PrePrint.Open(AddressOf Imprime,
                      Me.GetPrePrintOptions(currentWebSession.Report.FK_Turma))
    End Sub

    ''' <summary>
    ''' The first option depends on whether the school uses semesters in the session's school year:
    ''' Momentos if so, Periodo otherwise. ContagemFaltas is the only option given an argument, the
    ''' turma id; every other option carries an empty array.
    ''' </summary>
    Public Overridable Function GetPrePrintOptions(ByVal turmaId As Integer) As Tuple(Of PrePrint.Opcao, Object())()
        Return {
            If(Vars.SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession().AnoLectivo.Inteiro), Tuple.Create(PrePrint.Opcao.Momentos, Array.Empty(Of Object)()), Tuple.Create(PrePrint.Opcao.Periodo, Array.Empty(Of Object)())),
            Tuple.Create(PrePrint.Opcao.Sombreado, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.ContagemFaltas, New Object() {turmaId}),
            Tuple.Create(PrePrint.Opcao.Trancado, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.ComFaltasRecuperadas, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.FormatoNomeAluno, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.MostraFaltas, Array.Empty(Of Object)())
        }
    End Function

    Private Sub Imprime(ByVal data As PrePrintDTO)
        ' This only forces the value on. When FaltasRecuperadasParaOutraColuna is False, the
        ' dialog's own ConsiderarFaltasRecuperadas value is kept.
        If FaltasRecuperadasParaOutraColuna Then
            data.ConsiderarFaltasRecuperadas = True
        End If
        Dim currentWebSession As SessionHelper = SessionHelper.GetFromSession()
        Dim appInstance As ApplicationHelper = ApplicationHelper.GetFromApplication()

        ' Read once per run from the configuration row with Fk_Escola equal to 1. The same value
        ' is then used for every turma.
        Dim verificaRF = New Global.InovarDal.DALENSINOBASICO.Configuracao(Global.InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1).VerificaRF

        ' A turma list takes precedence over FK_Turma. With two turmas selected,
        ' StartImprimePautaAvaliacao runs twice and both sets of pages are added before the single
        ' publish below.
        If currentWebSession.Report.Turmas.Count > 0 Then
            For Each turma As KeyValuePair(Of Integer, String) In currentWebSession.Report.Turmas
                StartImprimePautaAvaliacao(turma.Key, data.Periodo, data.Momento, data.Formato, data.Trancado, data.ContagemFaltasPorCurso, data.Sombreado, data.ConsiderarFaltasRecuperadas, data.MostraFaltasPautas, appInstance.Config.TotalAulasFaltasPorPeriodo, appInstance.Config.OrdenarPautaAlfabeticamente, appInstance.Config.NumPautaTurmaProcesso, appInstance.Escola.ID, appInstance.Escola.Acores, verificaRF, data.FormatoNomeAluno)
            Next
        Else
            ' With no list, the single FK_Turma is printed. Print has already ensured it is not 0
            ' in this case.
            StartImprimePautaAvaliacao(currentWebSession.Report.FK_Turma, data.Periodo, data.Momento, data.Formato, data.Trancado, data.ContagemFaltasPorCurso, data.Sombreado, data.ConsiderarFaltasRecuperadas, data.MostraFaltasPautas, appInstance.Config.TotalAulasFaltasPorPeriodo, appInstance.Config.OrdenarPautaAlfabeticamente, appInstance.Config.NumPautaTurmaProcesso, appInstance.Escola.ID, appInstance.Escola.Acores, verificaRF, data.FormatoNomeAluno)
        End If
        ' Runs only after every turma has added its pages, so one output covers all of them.
        _pdf = PublishWithFileName(_send, data, Me.NomeReduzidoRelatorio)
    End Sub


    Private Sub StartImprimePautaAvaliacao(ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal momento As Global.InovarDal.IdentOrmModel.OrganizacaoPeriodo, ByVal tipo As InovarMais.Core.Shared.DownloadContentType, ByVal trancado As Boolean, ByVal faltasporcurso As Boolean, ByVal sombreado As Boolean, ByVal comFaltasRecuperadas As Boolean, ByVal mostrarFaltas As Boolean, ByVal totalAulasFaltasPorPeriodo As Boolean, ByVal ordenarPautaAlfabeticamente As Boolean, ByVal numPautaTurmaProcesso As Boolean, ByVal idEscola As Integer, ByVal isAzores As Boolean, ByVal verificaRF As Boolean, ByVal formatoNome As InovarServices.FormatoNomeAluno)
        Dim dts As New List(Of DataTable)
        ' The period name is computed before branching, so every table this turma returns gets the
        ' same label.
        Dim nomePeriodo = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(momento, periodo)

        ' A momento takes the semester GetReport, which receives the momento itself. The period
        ' route must first obtain the period's start, end and maximum situation dates.
        If momento IsNot Nothing Then
            dts = Global.InovarServices.Semestres.Relatorios.EB079.GetReport(pkTurma, momento, ordenarPautaAlfabeticamente, numPautaTurmaProcesso, trancado, faltasporcurso, idEscola, isAzores, comFaltasRecuperadas, FaltasRecuperadasParaOutraColuna, verificaRF, formatoNome)
        Else
            ' totalAulasFaltasPorPeriodo from the application config is passed only here, so it
            ' affects the period route's dates and not the momento route.
            Dim datasPeriodo = Global.InovarServices.EnsinoBasico.Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, UtilsNewLayout.DaListaDatasPeriodos, totalAulasFaltasPorPeriodo)
            dts = New Global.InovarServices.EnsinoBasico.Impressao.EB079().GetReport(pkTurma, periodo, datasPeriodo.DataInicio, datasPeriodo.DataTermo, datasPeriodo.DataMaxSituacaoEF, ordenarPautaAlfabeticamente, numPautaTurmaProcesso, trancado, faltasporcurso, idEscola, isAzores, comFaltasRecuperadas, FaltasRecuperadasParaOutraColuna, verificaRF, formatoNome)
        End If

        ' Each returned table is printed on its own, and both overloads skip tables with no rows.
        For Each dt As DataTable In dts
            ' Passing the Integer periodo selects the overload that takes a period number, so
            ' observations are looked up for that period. With a momento the moment's own
            ' observations are read as text, and that String argument selects the other
            ' overload, which prints that text as the observations.
            If momento IsNot Nothing Then
                ' The momento's observations are fetched again for each table in the loop.
                ImprimePautaAvaliacao(dt, pkTurma, TurmaServiceNovoLayout.GetObservacoesTurma(pkTurma, periodo, momento), tipo, trancado, faltasporcurso, sombreado, comFaltasRecuperadas, mostrarFaltas, nomePeriodo)
            Else
                ImprimePautaAvaliacao(dt, pkTurma, periodo, tipo, trancado, faltasporcurso, sombreado, comFaltasRecuperadas, mostrarFaltas, nomePeriodo)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Builds a page from one table on the momento route, with the observations already given as
    ''' text. The table must have a Legenda column, and its first row supplies both the legend and
    ''' the discipline header names.
    ''' </summary>
    Private Sub ImprimePautaAvaliacao(ByVal dt As DataTable, ByVal pkTurma As Integer, ByVal obsTurma As String, ByVal tipo As Global.InovarMais.Core.Shared.DownloadContentType, ByVal trancado As Boolean, ByVal faltasporcurso As Boolean, ByVal sombreado As Boolean, ByVal comFaltasRecuperadas As Boolean, ByVal mostrarFaltas As Boolean, nomePeriodo As String)
        ' An empty table adds no page and is not disposed here.
        If dt.Rows.Count = 0 Then
            Return
        End If

        Dim dtoReportBase As New DTOReport
        Dim service As New TurmaService
        Dim serviceCurriculos As New CurriculosServiceNovoLayout
        Dim serviceEscola = New Global.InovarServices.GLOBAL_.EscolaService
        Dim observacoes = obsTurma
        ' Only the first row's legend is used, and CStr needs it to be non-null. The column is
        ' then removed so it is not part of the report source.
        Dim legenda = CStr(dt.Rows(0)("Legenda"))

        dt.Columns.Remove("Legenda")
        dt.AcceptChanges()

        ' Footer titles, names and the hide flags used in the configuration below all come from
        ' this one lookup per table.
        Dim dataFooter = dtoReportBase.GetFooterDataPautaFrequencia(pkTurma)

        ' The header reads Disc1 to Disc20 from this first row, so at most twenty discipline names
        ' are shown.
        Dim disc = dt.Rows(0)



        ' Both branches fill the same constructor fields. They differ in the layout class, the
        ' header type, and the fact that only EB079a's AddSource is told whether the output is
        ' Excel.
        If FaltasRecuperadasParaOutraColuna Then
            Dim ConstrutorEB079a As New Global.Relatorios.Alunos.EB079a.Construtor
            With ConstrutorEB079a
                .IDRelatorio = Me.NomeReduzidoRelatorio
                .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
                .Turma = service.DaDesignacaoTurma(pkTurma)

                .TituloSecretario = dataFooter.TituloSecretario
                .Secretario = dataFooter.Secretario
                .TituloDocente = dataFooter.TituloDocente
                .DT = dataFooter.DT
                .OrgaoGestao = dataFooter.OrgaoGestao
                .NomeOrgaoGestao = dataFooter.NomeOrgaoGestao
                .Legenda = legenda
                .LegendaObservacoes = observacoes
                .Periodo = nomePeriodo
                .Ano = service.DaNomeAnoTurma(pkTurma)
                .Escola = serviceEscola.DaNomeEscolaPelaTurma(pkTurma)
                ' Takes the element at index 1 of the course data returned for this turma's id.
                .CursoCEF = serviceCurriculos.DaDadosCursosPelasTurmas({pkTurma})(pkTurma)(1)
                .MostraFaltas = mostrarFaltas
            End With

            Dim relatorioTmp = New Global.Relatorios.Alunos.EB079a(ConstrutorEB079a,
                                    New Global.Relatorios.Alunos.EB079a.Configuracao With {
                                         .EscondeDT = dataFooter.EscondeDT,
                                         .EscondeSecretario = dataFooter.EscondeSecretario,
                                         .EscondeDiretor = dataFooter.EscondeDiretor,
                                         .EscondeData = dataFooter.EscondeData,
                                         .ComSombreado = sombreado,
                                         .MostraLogoFSE = dataFooter.MostraLogoFSE}
            )

            relatorioTmp.SetCabecalhoDaTabela(
                New Global.Relatorios.Alunos.EB079a.NomeDisciplina With {.Disc1 = DataRows.Try(disc, "Disc1"), .Disc2 = DataRows.Try(disc, "Disc2"), .Disc3 = DataRows.Try(disc, "Disc3"), .Disc4 = DataRows.Try(disc, "Disc4"), .Disc5 = DataRows.Try(disc, "Disc5"), .Disc6 = DataRows.Try(disc, "Disc6"), .Disc7 = DataRows.Try(disc, "Disc7"), .Disc8 = DataRows.Try(disc, "Disc8"), .Disc9 = DataRows.Try(disc, "Disc9"), .Disc10 = DataRows.Try(disc, "Disc10"), .Disc11 = DataRows.Try(disc, "Disc11"), .Disc12 = DataRows.Try(disc, "Disc12"), .Disc13 = DataRows.Try(disc, "Disc13"), .Disc14 = DataRows.Try(disc, "Disc14"), .Disc15 = DataRows.Try(disc, "Disc15"), .Disc16 = DataRows.Try(disc, "Disc16"), .Disc17 = DataRows.Try(disc, "Disc17"), .Disc18 = DataRows.Try(disc, "Disc18"), .Disc19 = DataRows.Try(disc, "Disc19"), .Disc20 = DataRows.Try(disc, "Disc20")}
             )

            ' The second argument is True only when Excel was the format chosen in the dialog.
            relatorioTmp.AddSource(dt, tipo = InovarMais.Core.Shared.DownloadContentType.Excel)

            ' Each table adds its own page to the document that Imprime publishes later.
            AddPage(relatorioTmp, tipo, False)

        Else

            Dim ConstrutorEB079 As New Global.Relatorios.Alunos.EB079.Construtor
            With ConstrutorEB079
                .IDRelatorio = Me.NomeReduzidoRelatorio
                .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
                .Turma = service.DaDesignacaoTurma(pkTurma)

                .TituloSecretario = dataFooter.TituloSecretario
                .Secretario = dataFooter.Secretario
                .TituloDocente = dataFooter.TituloDocente
                .DT = dataFooter.DT
                .OrgaoGestao = dataFooter.OrgaoGestao
                .NomeOrgaoGestao = dataFooter.NomeOrgaoGestao
                .Legenda = legenda
                .LegendaObservacoes = observacoes
                .Periodo = nomePeriodo
                .Ano = service.DaNomeAnoTurma(pkTurma)
                .Escola = serviceEscola.DaNomeEscolaPelaTurma(pkTurma)
                .CursoCEF = serviceCurriculos.DaDadosCursosPelasTurmas({pkTurma})(pkTurma)(1)
                .MostraFaltas = mostrarFaltas
            End With

            Dim relatorioTmp = New Global.Relatorios.Alunos.EB079(ConstrutorEB079,
                                    New Global.Relatorios.Alunos.EB079.Configuracao With {
                                         .EscondeDT = dataFooter.EscondeDT,
                                         .EscondeSecretario = dataFooter.EscondeSecretario,
                                         .EscondeDiretor = dataFooter.EscondeDiretor,
                                         .EscondeData = dataFooter.EscondeData,
                                         .ComSombreado = sombreado,
                                         .MostraLogoFSE = dataFooter.MostraLogoFSE}
            )

            relatorioTmp.SetCabecalhoDaTabela(
                New Global.Relatorios.Alunos.EB079.Cabecalho With {.Disc1 = DataRows.Try(disc, "Disc1"), .Disc2 = DataRows.Try(disc, "Disc2"), .Disc3 = DataRows.Try(disc, "Disc3"), .Disc4 = DataRows.Try(disc, "Disc4"), .Disc5 = DataRows.Try(disc, "Disc5"), .Disc6 = DataRows.Try(disc, "Disc6"), .Disc7 = DataRows.Try(disc, "Disc7"), .Disc8 = DataRows.Try(disc, "Disc8"), .Disc9 = DataRows.Try(disc, "Disc9"), .Disc10 = DataRows.Try(disc, "Disc10"), .Disc11 = DataRows.Try(disc, "Disc11"), .Disc12 = DataRows.Try(disc, "Disc12"), .Disc13 = DataRows.Try(disc, "Disc13"), .Disc14 = DataRows.Try(disc, "Disc14"), .Disc15 = DataRows.Try(disc, "Disc15"), .Disc16 = DataRows.Try(disc, "Disc16"), .Disc17 = DataRows.Try(disc, "Disc17"), .Disc18 = DataRows.Try(disc, "Disc18"), .Disc19 = DataRows.Try(disc, "Disc19"), .Disc20 = DataRows.Try(disc, "Disc20")}
            )

            ' The EB079 layout gets the table without any format flag.
            relatorioTmp.AddSource(dt)

            AddPage(relatorioTmp, tipo, False)
        End If

        ' The table is disposed only after AddPage has received the report built on it.
        dt.Dispose()
    End Sub

    ''' <summary>
    ''' Period-route overload. It builds pages the same way as the String overload, but looks up the
    ''' observations in the turma's list by period number.
    ''' </summary>
    Private Sub ImprimePautaAvaliacao(ByVal dt As DataTable, ByVal pkTurma As Integer, ByVal periodo As Integer, ByVal tipo As Global.InovarMais.Core.Shared.DownloadContentType, ByVal trancado As Boolean, ByVal faltasporcurso As Boolean, ByVal sombreado As Boolean, ByVal comFaltasRecuperadas As Boolean, ByVal mostrarFaltas As Boolean, nomePeriodo As String)
        Dim dtoReportBase As New DTOReport
        If dt.Rows.Count = 0 Then
            Return
        End If

        Dim service As New TurmaService
        Dim serviceCurriculos As New CurriculosServiceNovoLayout
        Dim serviceEscola = New Global.InovarServices.GLOBAL_.EscolaService
        ' Indexed with periodo - 1, so period 1 reads element 0. periodo must be at least 1 and
        ' within the list's length.
        Dim observacoes = New TurmaServiceNovoLayout().DaListaObservacoesTurma(pkTurma)(periodo - 1)
        Dim legenda = CStr(dt.Rows(0)("Legenda"))
        dt.Columns.Remove("Legenda")
        dt.AcceptChanges()

        Dim dataFooter = dtoReportBase.GetFooterDataPautaFrequencia(pkTurma)

        Dim disc = dt.Rows(0)


        ' The branch choice is the same as in the String overload. Only the source of observacoes
        ' differs.
        If FaltasRecuperadasParaOutraColuna Then

            Dim ConstrutorEB079a As New Global.Relatorios.Alunos.EB079a.Construtor
            With ConstrutorEB079a
                .IDRelatorio = Me.NomeReduzidoRelatorio
                .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
                .Turma = service.DaDesignacaoTurma(pkTurma)

                .TituloSecretario = dataFooter.TituloSecretario
                .Secretario = dataFooter.Secretario
                .TituloDocente = dataFooter.TituloDocente
                .DT = dataFooter.DT
                .OrgaoGestao = dataFooter.OrgaoGestao
                .NomeOrgaoGestao = dataFooter.NomeOrgaoGestao
                .Legenda = legenda
                .LegendaObservacoes = observacoes
                .Periodo = nomePeriodo
                .Ano = service.DaNomeAnoTurma(pkTurma)
                .Escola = serviceEscola.DaNomeEscolaPelaTurma(pkTurma)
                .CursoCEF = serviceCurriculos.DaDadosCursosPelasTurmas({pkTurma})(pkTurma)(1)
                .MostraFaltas = mostrarFaltas
            End With


            Dim relatorioTmp = New Global.Relatorios.Alunos.EB079a(ConstrutorEB079a,
                                                New Global.Relatorios.Alunos.EB079a.Configuracao With {
                                                    .EscondeDT = dataFooter.EscondeDT,
                                                    .EscondeSecretario = dataFooter.EscondeSecretario,
                                                    .EscondeDiretor = dataFooter.EscondeDiretor,
                                                    .EscondeData = dataFooter.EscondeData,
                                                    .ComSombreado = sombreado,
                                                    .MostraLogoFSE = dataFooter.MostraLogoFSE}
                            )

            relatorioTmp.SetCabecalhoDaTabela(
                New Global.Relatorios.Alunos.EB079a.NomeDisciplina With {.Disc1 = DataRows.Try(disc, "Disc1"), .Disc2 = DataRows.Try(disc, "Disc2"), .Disc3 = DataRows.Try(disc, "Disc3"), .Disc4 = DataRows.Try(disc, "Disc4"), .Disc5 = DataRows.Try(disc, "Disc5"), .Disc6 = DataRows.Try(disc, "Disc6"), .Disc7 = DataRows.Try(disc, "Disc7"), .Disc8 = DataRows.Try(disc, "Disc8"), .Disc9 = DataRows.Try(disc, "Disc9"), .Disc10 = DataRows.Try(disc, "Disc10"), .Disc11 = DataRows.Try(disc, "Disc11"), .Disc12 = DataRows.Try(disc, "Disc12"), .Disc13 = DataRows.Try(disc, "Disc13"), .Disc14 = DataRows.Try(disc, "Disc14"), .Disc15 = DataRows.Try(disc, "Disc15"), .Disc16 = DataRows.Try(disc, "Disc16"), .Disc17 = DataRows.Try(disc, "Disc17"), .Disc18 = DataRows.Try(disc, "Disc18"), .Disc19 = DataRows.Try(disc, "Disc19"), .Disc20 = DataRows.Try(disc, "Disc20")}
            )

            ' As in the other overload, Excel output is flagged only for the EB079a layout.
            relatorioTmp.AddSource(dt, tipo = InovarMais.Core.Shared.DownloadContentType.Excel)

            AddPage(relatorioTmp, tipo, False)
        Else
            Dim ConstrutorEB079 As New Global.Relatorios.Alunos.EB079.Construtor
            With ConstrutorEB079
                .IDRelatorio = Me.NomeReduzidoRelatorio
                .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
                .Turma = service.DaDesignacaoTurma(pkTurma)

                .TituloSecretario = dataFooter.TituloSecretario
                .Secretario = dataFooter.Secretario
                .TituloDocente = dataFooter.TituloDocente
                .DT = dataFooter.DT
                .OrgaoGestao = dataFooter.OrgaoGestao
                .NomeOrgaoGestao = dataFooter.NomeOrgaoGestao
                .Legenda = legenda
                .LegendaObservacoes = observacoes
                .Periodo = nomePeriodo
                .Ano = service.DaNomeAnoTurma(pkTurma)
                .Escola = serviceEscola.DaNomeEscolaPelaTurma(pkTurma)
                .CursoCEF = serviceCurriculos.DaDadosCursosPelasTurmas({pkTurma})(pkTurma)(1)
                .MostraFaltas = mostrarFaltas
            End With


            Dim relatorioTmp = New Global.Relatorios.Alunos.EB079(ConstrutorEB079,
                                                New Global.Relatorios.Alunos.EB079.Configuracao With {
                                                    .EscondeDT = dataFooter.EscondeDT,
                                                    .EscondeSecretario = dataFooter.EscondeSecretario,
                                                    .EscondeDiretor = dataFooter.EscondeDiretor,
                                                    .EscondeData = dataFooter.EscondeData,
                                                    .ComSombreado = sombreado,
                                                    .MostraLogoFSE = dataFooter.MostraLogoFSE}
                            )

            relatorioTmp.SetCabecalhoDaTabela(
                New Global.Relatorios.Alunos.EB079.Cabecalho With {.Disc1 = DataRows.Try(disc, "Disc1"), .Disc2 = DataRows.Try(disc, "Disc2"), .Disc3 = DataRows.Try(disc, "Disc3"), .Disc4 = DataRows.Try(disc, "Disc4"), .Disc5 = DataRows.Try(disc, "Disc5"), .Disc6 = DataRows.Try(disc, "Disc6"), .Disc7 = DataRows.Try(disc, "Disc7"), .Disc8 = DataRows.Try(disc, "Disc8"), .Disc9 = DataRows.Try(disc, "Disc9"), .Disc10 = DataRows.Try(disc, "Disc10"), .Disc11 = DataRows.Try(disc, "Disc11"), .Disc12 = DataRows.Try(disc, "Disc12"), .Disc13 = DataRows.Try(disc, "Disc13"), .Disc14 = DataRows.Try(disc, "Disc14"), .Disc15 = DataRows.Try(disc, "Disc15"), .Disc16 = DataRows.Try(disc, "Disc16"), .Disc17 = DataRows.Try(disc, "Disc17"), .Disc18 = DataRows.Try(disc, "Disc18"), .Disc19 = DataRows.Try(disc, "Disc19"), .Disc20 = DataRows.Try(disc, "Disc20")}
            )

            relatorioTmp.AddSource(dt)

            AddPage(relatorioTmp, tipo, False)
        End If

        ' Disposed after its page was added, the same as in the String overload.
        dt.Dispose()
    End Sub
End Class

''' <summary>
''' The same report with FaltasRecuperadasParaOutraColuna on. Every page uses the EB079a layout, and
''' Imprime always forces ConsiderarFaltasRecuperadas.
''' </summary>
Public Class EB079A
    Inherits EB079

    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB079A")
        Me.FaltasRecuperadasParaOutraColuna = True
    End Sub

    ''' <summary>
    ''' The same options as the base list without ComFaltasRecuperadas, since Imprime sets
    ''' ConsiderarFaltasRecuperadas to True for this class regardless. PDF_DOC_Excel moves to the
    ''' end.
    ''' </summary>
    Public Overrides Function GetPrePrintOptions(ByVal turmaId As Integer) As Tuple(Of PrePrint.Opcao, Object())()
        Return {
            If(Vars.SingularCases.EscolaUsaSemestres(SessionHelper.GetFromSession().AnoLectivo.Inteiro), Tuple.Create(PrePrint.Opcao.Momentos, Array.Empty(Of Object)()), Tuple.Create(PrePrint.Opcao.Periodo, Array.Empty(Of Object)())),
            Tuple.Create(PrePrint.Opcao.Sombreado, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.ContagemFaltas, New Object() {turmaId}),
            Tuple.Create(PrePrint.Opcao.Trancado, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.FormatoNomeAluno, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.MostraFaltas, Array.Empty(Of Object)()),
            Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, Array.Empty(Of Object)())
        }
    End Function
End Class
