' Builds the "Pauta de avaliação" report for one or more selected classes and returns it as a file
' through the IAmReportButton contract. A click runs Print, which checks that a class is selected
' and opens an options dialog. The dialog calls back into Imprime, which saves the output format
' and extension in fields and starts a background task. That task runs JoinPages, which adds
' report pages for each class, and then PrintIt, which publishes the pages into _pdf. Each class's
' subjects are split into batches of up to 16, one report page per batch, and a configuration flag
' picks one of two layouts.
Imports Relatorios.Alunos
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.DALDTOs
Imports Relatorios.Alunos.EB031.Formula
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Extensions
Imports InovarDal.IdentOrmModel
Imports EnsinoBasico.Msg

Public Class EB031
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Decides whether PrintIt sends the result on publish. It stays True on the click path and is
    ''' replaced only when Print(send) is called.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' _Tipo and _Extensao are set in Imprime and read later in PrintIt and AddPage, so they carry
    ''' the dialog's choices across the background task.
    ''' </summary>
    Private _Tipo As DownloadContentType
    Private _Extensao As String

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The same short name is used as the title on every page and as the published file
            ' name in PrintIt.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                InovarServices.EnsinoBasico.NivelEnsino.CicloEnsinoBasico, InovarServices.EnsinoBasico.NivelEnsino.ClassesNaoEquiparadas, InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais, InovarServices.EnsinoBasico.NivelEnsino.CursoTecnicoSuperior,
                InovarServices.EnsinoBasico.NivelEnsino.CursosSecundario, InovarServices.EnsinoBasico.NivelEnsino.EnsinoArticulado, InovarServices.EnsinoBasico.NivelEnsino.CursosEFA, InovarServices.EnsinoBasico.NivelEnsino.CursosCEF
            }
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag must be stored before the shared Print runs, because the publish step reads it
        ' only at the end of the task.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Starts with every ReportDataNeeded value set to False, so values added to the enum
            ' later default to not needed. Only the single class and the class list are then
            ' requested.
            Dim _neededData As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As Integer In [Enum].GetValues(GetType(ReportDataNeeded))
                _neededData(CType(item, ReportDataNeeded)) = False
            Next

            _neededData(ReportDataNeeded.Turma) = True
            _neededData(ReportDataNeeded.Turmas) = True
            Return _neededData
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB031")
        ButtonToolTip = "Pauta de avaliação"
        ' The click path calls the parameterless Print, so _send keeps its default of True.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _ComSombreado As Boolean
    ''' <summary>
    ''' Write-only switch that is passed on as the shading argument of each report page built
    ''' afterwards.
    ''' </summary>
    Public WriteOnly Property ComSombreado As Boolean
        Set(value As Boolean)
            _ComSombreado = value
        End Set
    End Property

    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(SessionId))
        Dim session = SessionHelper.GetFromSession()

        ' Printing needs either one class in FK_Turma or at least one entry in the Turmas list.
        ' With neither, the user gets a warning and the dialog never opens.
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' The first option depends on the school year: schools that use semesters get a Momentos
        ' choice and the others a Periodo choice. This is why Imprime later branches on whether
        ' Momento is Nothing. ComAverbamento is the only option given an argument, True.
        Dim _PrePrint =
                New Tuple(Of PrePrint.Opcao, Object())() {
                    If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(session.AnoLectivo.Inteiro), Tuple.Create(PrePrint.Opcao.Momentos, New Object() {}),
                    Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})),
                    Tuple.Create(PrePrint.Opcao.Estatistica, New Object() {}),
                    Tuple.Create(PrePrint.Opcao.Trancado, New Object() {}),
                    Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}),
                    Tuple.Create(PrePrint.Opcao.FormatoNomeAluno, New Object() {}),
                    Tuple.Create(PrePrint.Opcao.ComAverbamento, New Object() {True}),
                    Tuple.Create(PrePrint.Opcao.MostraFaltas, New Object() {})
                }.ToList()

        ' The grade option is added only when the school's NIF equals this one literal value. For
        ' every other school, that option is simply missing from the dialog.
        If ApplicationHelper.GetFromApplication.Escola.NIF = "500828628" Then
            _PrePrint.Add(Tuple.Create(PrePrint.Opcao.OpcaoDeNotas, New Object() {}))
        End If

        PrePrint.Open(AddressOf Imprime, _PrePrint.ToArray())
    End Sub

    Private Sub Imprime(param As PrePrintDTO)
        _Tipo = param.Formato
        _Extensao = param.Extensao
        Dim session = SessionHelper.GetFromSession()

        ' Packs the dialog's choices with the session's class selection into one object, because
        ' the background task gets a single Object argument. The full dialog result is also kept
        ' in PrePrintConfis for the Excel footer setting used in AddPage.
        Dim data = New MyData(param.Estatistica, param.Trancado, session.Report.Turmas.Keys.ToList(), session.Report.FK_Turma, param.Periodo, param.FormatoNomeAluno, param.ComAverbamentos, param.MostraFaltasPautas, param.ImprimirNotasInternas, param.Momento) With {.PrePrintConfis = param}

        Dim t = New ASyncTask(300, "", Nothing)

        ' JoinPages is the work passed to the task and PrintIt the follow-up, so every page must
        ' be added before PublishWithFileName collects them.
        t.Run(AddressOf JoinPages, data, AddressOf PrintIt)

    End Sub

    Private Sub JoinPages(param As Object)
        Dim data As MyData = DirectCast(param, MyData)

        ' When several classes are selected, the same MyData is reused and its PK_Turma is
        ' overwritten on each pass. With no list, the single FK_Turma copied from the session is
        ' printed.
        If data.PKs_Turma.Count > 0 Then
            For Each pk_Turma In data.PKs_Turma
                data.PK_Turma = pk_Turma

                ImprimeMapa031(data)
            Next
        Else
            ImprimeMapa031(data)
        End If
    End Sub


    Private Sub PrintIt()
        _pdf = PublishWithFileName(_send, _Tipo, _Extensao, NomeReduzidoRelatorio, False)
    End Sub


    Private Sub ImprimeMapa031(dto As MyData)

        ' Subject abbreviations have their spaces removed before use, because they become column
        ' headers.
        Dim lpai = New TurmaServiceNovoLayout().DaListaDisciplinasTurmaEDeEnsinoArticulado(dto.PK_Turma, True).ToStack

        For Each disc In lpai
            disc.Abreviatura = InovarServices.EnsinoBasico.UtilService.RemoveEspacosDisciplina(disc.Abreviatura)
        Next

        ' The page count is the ceiling of subjects divided by 16. For example, 35 subjects give
        ' 2.1875, which rounds up to 3 calls, each given the next batch that Pop(16) takes from
        ' the stack. With zero subjects the count is 0 and no page is added.
        Dim factor = lpai.Count / 16
        Dim top = System.Math.Ceiling(factor)

        For i = 1 To top
            ImprimeMapa031Final(lpai.Pop(16), dto)
        Next
    End Sub

    Private Sub ImprimeMapa031Final(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        ' When MostrarCFNaPauta is set, the EB031 layout is used. Otherwise the layout with total
        ' absences in the first column is used. Both query, check for rows and set headers in the
        ' same order.
        If dto.MyApp.Config.MostrarCFNaPauta Then
            ImprimeMapa031SemFaltasTotais(lDisciplinas, dto)
        Else
            ImprimeMapa031ComFaltasTotais(lDisciplinas, dto)
        End If
    End Sub

    Private Sub ImprimeMapa031SemFaltasTotais(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        Dim datasource As DataTable = Nothing

        ' With no Momento, the period dates come from the chosen Periodo and the class's period
        ' dates. A semester Momento instead goes through the semester query, which takes no dates.
        If dto.Momento Is Nothing Then
            Dim datas = Impressao.Helper.BuildDatasPeriodos(dto.Periodo, dto.DaListaDatasPeriodos(dto.PK_Turma), dto.MyApp.Config.TotalAulasFaltasPorPeriodo)
            datasource = New Impressao.EB031().Listar(dto.PK_Turma, dto.Periodo, datas.DataInicioPeriodo, datas.DataInicio, datas.DataTermo, datas.DataMaxSituacaoEF, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.Trancado, dto.MyApp.Escola.Acores, False, dto.FormatoNome, dto.ComAverbamento, dto.comNotasInternas)
        Else
            datasource = Semestres.Relatorios.EB031.Listar(dto.PK_Turma, dto.Momento, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.Trancado, dto.MyApp.Escola.Acores, False, dto.FormatoNome, dto.ComAverbamento, dto.comNotasInternas, False)
        End If

        ' An empty result adds no page for this batch, so a class without rows adds nothing to the
        ' output. This check also keeps the row 0 reads below from failing.
        If datasource.Rows.Count = 0 Then
            Return
        End If

        Dim _EscolaService = New GLOBAL_.EscolaService
        Dim _TurmaService = New InovarServices.EnsinoBasico.TurmaService
        Dim service As TurmaServiceNovoLayout = New TurmaServiceNovoLayout

        ' The fixed legend for FJ, FI and CF comes first, followed by the grade legend that the
        ' query returns on its first row.
        Dim LegendaDeNotas As String = "FJ » Faltas Justificadas; FI » Faltas Injustificadas; CF » Classificação Final; " & CStr(datasource.Rows.Item(0).Item("LegendaNotas"))

        Dim alineas As String = CStr(datasource.Rows(0).Item("Alineas"))
        Dim obs = TurmaServiceNovoLayout.GetObservacoesTurma(dto.PK_Turma, dto.Periodo, dto.Momento)

        Dim footer = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)

        Dim periodo As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Momento, dto.Periodo)

        Dim Report As New Relatorios.Alunos.EB031(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, _TurmaService.DaNomeAnoTurma(dto.PK_Turma), _EscolaService.DaNomeEscolaPelaTurma(dto.PK_Turma), periodo, _TurmaService.DaDesignacaoTurma(dto.PK_Turma), LegendaDeNotas, footer.TituloSecretario, footer.Secretario, footer.DT, footer.TituloDocente, footer.NomeOrgaoGestao, footer.OrgaoGestao, dto.Estatistica, _ComSombreado, footer.EscondeData, footer.EscondeDiretor, footer.EscondeDT, footer.EscondeSecretario, If(dto.Trancado, "--", ""), alineas, obs, dto.MostraFaltasPautas, footer.MostraLogoFSE)
        Dim parameters As New Dictionary(Of String, Object)
        Dim parametersEstatistica As New Dictionary(Of String, Object)

        ' Header parameters are numbered from 1 and filled from the 0-based batch. For example,
        ' Disc1doCabecalho gets the first subject's abbreviation and Disc16doCabecalho the
        ' sixteenth.
        For i = 1 To lDisciplinas.Count
            parameters("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
        Next

        ' Without statistics, parametersEstatistica stays empty, so no percentage values are set
        ' on _Pct and no level sub-source is added.
        If dto.Estatistica Then
            Dim estatistica = Impressao.EB031.GetEstatisticaAndFillDictionary(datasource, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta)
            parametersEstatistica = estatistica.DictionaryPosNeg

            Report.AddSubNivelSource(estatistica.DTNiveis)
        End If

        Dim serviceUtil = New GLOBAL_.UtilService

        Dim _Nota = New Nota

        Dim _Pct = New Percentagem

        ' The dictionary keys are matched onto the header and percentage formula objects before
        ' they are given to the report.
        serviceUtil.SetValuesOfDictionaryTo(parameters, _Nota)
        serviceUtil.SetValuesOfDictionaryTo(parametersEstatistica, _Pct)

        Report.AddSource(datasource)
        Report.AddSubRow(_Pct)

        Report.SetCabecalhoDaTabela(_Nota)
        Report.SetToReport()

        ' Pages build up on the button and are published together in PrintIt. ExcelComRodape from
        ' the dialog controls the footer for Excel output.
        Me.AddPage(Report, _Tipo, dto.PrePrintConfis.ExcelComRodape)
    End Sub

    Private Sub ImprimeMapa031ComFaltasTotais(lDisciplinas As IEnumerable(Of DTODisciplinasTurma), dto As MyData)
        Dim datasource As DataTable = Nothing

        If dto.Momento Is Nothing Then
            Dim datas = Impressao.Helper.BuildDatasPeriodos(dto.Periodo, dto.DaListaDatasPeriodos(dto.PK_Turma), dto.MyApp.Config.TotalAulasFaltasPorPeriodo)
            datasource = New Impressao.EB031_ComFaltasTotais().Listar(dto.PK_Turma, dto.Periodo, datas.DataInicioPeriodo, datas.DataInicio, datas.DataTermo, datas.DataMaxSituacaoEF, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.Trancado, dto.MyApp.Escola.Acores, False, dto.FormatoNome, dto.ComAverbamento)
        Else
            ' The semester query here passes False and then True for its last two arguments, where
            ' the CF layout passes comNotasInternas and False.
            datasource = Semestres.Relatorios.EB031.Listar(dto.PK_Turma, dto.Momento, lDisciplinas, dto.MyApp.Config.NumPautaTurmaProcesso, dto.MySession.AnoLectivo.Inteiro, dto.MyApp.Config.OrdenarPautaAlfabeticamente, dto.Trancado, dto.MyApp.Escola.Acores, False, dto.FormatoNome, dto.ComAverbamento, False, True)
        End If

        If datasource.Rows.Count = 0 Then
            Return
        End If

        With New InovarServices.EnsinoBasico.TurmaService
            Dim _EscolaService = New GLOBAL_.EscolaService
            Dim serviceUtil = New GLOBAL_.UtilService
            ' This layout uses only the returned grade legend, without the FJ/FI/CF prefix.
            Dim Legenda As String = CStr(datasource.Rows(0).Item("LegendaNotas"))
            Dim alineas As String = CStr(datasource.Rows(0).Item("Alineas"))
            Dim obs = TurmaServiceNovoLayout.GetObservacoesTurma(dto.PK_Turma, dto.Periodo, dto.Momento)
            Dim footer = dto.GetFooterDataPautaFrequencia(dto.PK_Turma)
            Dim periodo As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(dto.Momento, dto.Periodo)

            ' Class name and designation come from the TurmaService opened by the With block. The
            ' other arguments match the CF layout.
            Dim Report As New Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna(NomeReduzidoRelatorio, dto.MySession.AnoLectivo.Texto, .DaNomeAnoTurma(dto.PK_Turma), _EscolaService.DaNomeEscolaPelaTurma(dto.PK_Turma), periodo, .DaDesignacaoTurma(dto.PK_Turma), Legenda, footer.TituloSecretario, footer.Secretario, footer.DT, footer.TituloDocente, footer.NomeOrgaoGestao, footer.OrgaoGestao, dto.Estatistica, _ComSombreado, footer.EscondeData, footer.EscondeDiretor, footer.EscondeDT, footer.EscondeSecretario, If(dto.Trancado, "--", ""), alineas, obs, dto.MostraFaltasPautas, footer.MostraLogoFSE)
            Dim parameters As New Dictionary(Of String, Object)
            Dim parametersEstatistica As New Dictionary(Of String, Object)

            For i = 1 To lDisciplinas.Count
                parameters("Disc{0}doCabecalho".FormatWith(i)) = lDisciplinas(i - 1).Abreviatura
            Next

            If dto.Estatistica Then
                Dim estatistica = Impressao.EB031.GetEstatisticaAndFillDictionary(datasource, lDisciplinas, dto.MyApp.Config.MostrarCFNaPauta)
                parametersEstatistica = estatistica.DictionaryPosNeg

                Report.AddSubNivelSource(estatistica.DTNiveis)
            End If

            Dim utilDicionarios = New GLOBAL_.UtilService

            ' This layout's own Formula types are used, not the imported EB031 Nota and
            ' Percentagem.
            Dim _Nota = New Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna.Formula.Nota

            Dim _Pct = New Relatorios.Alunos.EB031_ComFaltasTotaisNaPrimeiraColuna.Formula.Percentagem

            utilDicionarios.SetValuesOfDictionaryTo(parameters, _Nota)
            utilDicionarios.SetValuesOfDictionaryTo(parametersEstatistica, _Pct)

            Report.AddSource(datasource)
            Report.AddSubRow(_Pct)

            Report.SetCabecalhoDaTabela(_Nota)
            Report.SetToReport()

            Me.AddPage(Report, _Tipo, dto.PrePrintConfis.ExcelComRodape)
        End With
    End Sub

    ''' <summary>
    ''' Carries one print request through the background task. PK_Turma is changed on each pass in
    ''' JoinPages, and PrePrintConfis is set after construction.
    ''' </summary>
    Friend Class MyData
        Inherits DTOReport

        Public Property Estatistica As Boolean
        Public Property Trancado As Boolean
        Public Property Periodo As Integer
        Public Property ComAverbamento As Boolean
        ''' <summary>
        ''' The True default is always overwritten by the constructor's comFaltas argument.
        ''' </summary>
        Public Property MostraFaltasPautas As Boolean = True
        Public Property PKs_Turma As List(Of Integer)
        Public Property PK_Turma As Integer
        Public Property FormatoNome As FormatoNomeAluno
        Public Property comNotasInternas As Boolean
        Public Property Momento As OrganizacaoPeriodo
        ''' <summary>
        ''' The constructor never sets Formato. The output format used is the button's _Tipo field.
        ''' </summary>
        Public Property Formato As DownloadContentType

        Public Sub New(estatistica As Boolean, trancado As Boolean, pksTurma As List(Of Integer), pkTurma As Integer, periodo As Integer, formatoNome As FormatoNomeAluno, comAverbamento As Boolean, comFaltas As Boolean, notasInternas As Boolean, momento As OrganizacaoPeriodo)
            Me.comNotasInternas = notasInternas
            Me.Estatistica = estatistica
            Me.Trancado = trancado
            Me.PKs_Turma = pksTurma
            Me.PK_Turma = pkTurma
            Me.Periodo = periodo
            Me.FormatoNome = formatoNome
            Me.ComAverbamento = comAverbamento
            Me.MostraFaltasPautas = comFaltas
            Me.Momento = momento
        End Sub
    End Class
End Class
