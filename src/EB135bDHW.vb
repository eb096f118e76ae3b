' Builds the EB135b end-of-period report for one school year, using data-warehouse figures, and
' delivers it as a PDF or Word file. The parameterless Print checks the school NIF and the
' selected year, then opens a pre-print dialog whose callback fills a CrViewModelDTO. A background
' task then runs Imprime, which builds the view model and stores it in _modelos under that DTO.
' Finish takes the model back out of _modelos, renders it through FazReport into Crystal Reports
' subreports and formulas, and either downloads the bytes or publishes them on the bus, depending
' on _send.
Imports System.Linq
Imports Gizmox.WebGUI.Forms
Imports InovarDestaques
Imports InovarMais.Core.Extensions
Imports InovarMais.Reporting
Imports InovarMais.Reporting.EB
Imports InovarServices
Imports InovarServices.CrystalReportsExtensions
Imports Relatorios
Imports System.Collections.Generic
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports DW
Imports DW.Entities
Imports InovarAlunos.Relatorios.Crystal
Imports InovarMais.Core.Charts
Imports InovarMais.Core.Shared
Imports i9.Services

''' <summary>
''' Report button for EB135b. The report bytes are kept in _pdf after each run, and the per-request
''' models are kept in _modelos between the background build and the export.
''' </summary>
Public Class EB135bDHW
    Inherits ButtonReport
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses the delivery path in Finish: True downloads the file to the user, False publishes it
    ''' as a Msg.ImprimeRelatorio. It stays True unless Print(send) has been called.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf() As Byte
    Private modelo As CRViewModelRelatorioFinalPeriodoAnoDataWareHousing
    ''' <summary>
    ''' Links each request DTO to the model built for it, so Finish reads the model Imprime made for
    ''' the same request. Every access is inside SyncLock because Imprime and Finish run as
    ''' callbacks of an ASyncTask.
    ''' </summary>
    Private ReadOnly _modelos As New Dictionary(Of CrViewModelDTO, CRViewModelRelatorioFinalPeriodoAnoDataWareHousing)
    Private _erro As String
    Private _lpdf As New List(Of Stream)
    Private _tipo As DownloadContentType
    Private _extensao As String

    ''' <summary>
    ''' Sets the button caption from the "EB135b" code, passed through the certification naming
    ''' helper, and wires the click to the parameterless Print.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB135b")
        ButtonToolTip = "Relatório de final de período Ano de escolaridade."
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Runs the current ButtonText through the certification helper again. The result is also the
    ''' base file name used by Finish and the footer text used in FazReport.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property


    ''' <summary>
    ''' Lets callers choose between download and bus publication before starting the normal print
    ''' flow; the flag lasts for later runs on this instance.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    ''' <summary>
    ''' The button is offered for these four teaching levels.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Secundario, NivelEnsino.PreSecundario, NivelEnsino.PreEscolar, NivelEnsino.Basico}
        End Get
    End Property


    ''' <summary>
    ''' Starts with every ReportDataNeeded value set to False so the dictionary holds a key for each
    ''' member. Only Anos is then turned on, because the report needs just the selected school year.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                res(x) = False
            Next
            res(ReportDataNeeded.Anos) = True
            Return res
        End Get
    End Property


    ''' <summary>
    ''' Entry point from the button click. It stops with a warning when a precondition fails and
    ''' otherwise hands control to the pre-print dialog.
    ''' </summary>
    Private Sub Print()
        ' The NIF is checked twice, once on the application-level school and once on the session's
        ' application, and both must be numeric. An empty or alphanumeric NIF stops the print
        ' here.
        If (IsNumeric(ApplicationHelper.GetFromApplication.Escola.NIF) = False) Then
            MyMsg.W("Para imprimir este relatório tem de ter o NIF da escola definido.")
            Return
        End If

        Dim sh = SessionHelper.GetFromSession()
        If (Not IsNumeric(New ApplicationSession(SessionId).App.Escola.NIF)) Then
            MyMsg.W("Para imprimir este relatório tem de ter o NIF da escola definido.")
            Return
        End If

        ' An ID of 0 means that no school year was chosen in the report selector.
        If sh.Report.IDAnoEscolarRelatorioTurmas = 0 Then
            MyMsg.W("Não selecionou o ano escolar.")
            Return
        End If
        ' Schools on semesters get a moment picker limited to the selected year, and all others
        ' get the ordinary period picker. The PDF/DOC format choice is always offered first.
        Dim usaSemestres As Boolean = Vars.SingularCases.EscolaUsaSemestres(sh.AnoLectivo.Inteiro)
        Dim items = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {}),
        If(usaSemestres, Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MomentosAnoLetivoIdAno, {sh.Report.IDAnoEscolarRelatorioTurmas}), Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodo, New Object() {}))
        }

        ' The dialog calls Print(PrePrintDTO) back with the user's choices.
        PrePrint.Open(AddressOf Print, items)
    End Sub

    ''' <summary>
    ''' Records the chosen extension and download format for Finish. It then builds the request DTO
    ''' from the selected year and the period.
    ''' </summary>
    Private Sub Print(data As PrePrintDTO)
        _extensao = data.Extensao
        _tipo = data.Formato
        Dim sh = SessionHelper.GetFromSession()
        ' Combines the period and the moment from the dialog into one period value, so semester
        ' and trimester schools share the same downstream model.
        Dim periodo = CRViewModelDataWareHousingBase.GetPeriodoEnum(data.Periodo, data.Momento)
        Dim d As New CrViewModelDTO With {
        .IDAnoEscolarRelatorioTurmas = sh.Report.IDAnoEscolarRelatorioTurmas,
        .Periodo = periodo
        }

        Dim a As New ASyncTask
        ' The same DTO instance is passed to both callbacks, so Finish can find, under it, the
        ' model that Imprime stored in _modelos.
        a.Run(AddressOf Imprime, d, AddressOf Finish, d)
    End Sub

    ''' <summary>
    ''' Exports the report and delivers it. ExternalRedirect selects PDF, and any other content type
    ''' selects Word.
    ''' </summary>
    Private Sub Finish(d As CrViewModelDTO)
        Dim tipodoc = If(_tipo = DownloadContentType.ExternalRedirect, ExportFormatType.PortableDocFormat, ExportFormatType.WordForWindows)
        ' FazReport reads the model that Imprime stored for this same request, so Imprime must
        ' have run for this same request first.
        Dim modeloPedido As CRViewModelRelatorioFinalPeriodoAnoDataWareHousing = Nothing
        ' The entry is read and removed under the same lock, so the model is used once and does
        ' not stay in the dictionary after delivery. If nothing was stored for d, Nothing is
        ' passed on to FazReport.
        SyncLock _modelos
            _modelos.TryGetValue(d, modeloPedido)
            _modelos.Remove(d)
        End SyncLock
        ' The level is looked up again from the year ID, because FazReport needs it to choose the
        ' template and the column layout.
        _pdf = FazReport(modeloPedido, d.MyApp.Escola.NomeImpressao, tipodoc, DW.LevelEnum.GetLevelByID(d.IDAnoEscolarRelatorioTurmas)).ToByteArray
        If _send Then
            ' A ".zip" extension from the dialog is replaced by ".doc" in the file name. Every
            ' other extension is kept as it is.
            SendFile(PDF, NomeReduzidoRelatorio & If(_extensao = ".zip", ".doc", _extensao), _tipo)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, _pdf, NomeReduzidoRelatorio, If(_extensao = ".zip", ".doc", _extensao), _tipo))
        End If
        UiExtensions.Clean(_lpdf)
    End Sub


    ''' <summary>
    ''' Runs in the background step. It builds the data-warehouse model for the regular teaching
    ''' type, the selected level, the school year, the period and the school's NIF and Azores flag,
    ''' and then stores it for Finish.
    ''' </summary>
    Private Sub Imprime(d As CrViewModelDTO)
        Dim sh = d.MySession
        Dim nomeEscola = d.MyApp.Escola.NomeImpressao
        Dim modeloPedido = New CRViewModelRelatorioFinalPeriodoAnoDataWareHousing(DW.TipoEnsino.Regular, DW.LevelEnum.GetLevelByID(d.IDAnoEscolarRelatorioTurmas), sh.AnoLectivo.Inteiro, d.Periodo, 12, d.MyApp.Escola.Acores, d.MyApp.Escola.NIF)
        ' Writing under the lock keeps the store from clashing with Finish removing another
        ' request's entry at the same time.
        SyncLock _modelos
            _modelos(d) = modeloPedido
        End SyncLock
        modelo = modeloPedido
    End Sub

    ''' <summary>
    ''' Pulls every table and total from the model, picks a template by level, binds each subreport
    ''' and formula, and returns the exported stream. The data is gathered before the report object
    ''' is created, so a failing getter aborts before any template is loaded.
    ''' </summary>
    Private Function FazReport(arm As CRViewModelRelatorioFinalPeriodoAnoDataWareHousing, nomeEscola As String, tipo As ExportFormatType, ano As LevelEnum) As Stream
        ' True only for the first cycle. That case uses the first-cycle template, leaves out the
        ' Sub8 statistics subreports, and labels the last class column "% Sucesso" in place of
        ' "Média".
        Dim ens As Boolean = ano.NivelDeEnsino.Equals(DW.NivelDeEnsino.PrimeiroCiclo)

        Dim dd As New DTOReport

        ' Used in two ways. It is the argument that fetches the second block of data for the "_a",
        ' "_b2", "_segundo" and "_2" subreports (the first block uses 0), and it is the number of
        ' class columns each subreport holds.
        Dim quantidadeAnosPrimeiroCiclo = 12
        Dim crvm As CRViewModelRelatorioFinalPeriodoAnoDataWareHousing = arm
        Dim dta1 = crvm.GetDAD1()
        Dim listDAD1Percentagems = crvm.GetDAD1Percentegens()
        Dim dta2 = crvm.GetDAD2()
        Dim lDta2Percentagems = crvm.GetDAD2Percentegens()
        Dim dta3 = crvm.GetDAA(0)
        Dim listGLobalAsNumericsPrimeiro = crvm.GetDAAGlobal(0)
        Dim listGLobalAsNumericsSegundo = crvm.GetDAAGlobal(quantidadeAnosPrimeiroCiclo)
        Dim dta3_global_Insucesso_Primeiro = crvm.GetDAAGlobalInsucesso(0)
        Dim dta3_global_Insucesso_Segundo = crvm.GetDAAGlobalInsucesso(quantidadeAnosPrimeiroCiclo)
        Dim dta3_global_Sucesso_Primeiro = crvm.GetDAAGlobalSuscesso(0)
        Dim dta3_global_Sucesso_Segundo = crvm.GetDAAGlobalSuscesso(quantidadeAnosPrimeiroCiclo)
        Dim listTotalPercentInsucesso = crvm.GetListaTotalPercentInsucesso()
        Dim dta_3_Segundo = crvm.GetDAA(quantidadeAnosPrimeiroCiclo)
        ' The "MaisDeDozeTurmas" formula is set from this. It is True as soon as the second block
        ' has any row, meaning the classes overflow the first set of columns.
        Dim mostrarAnosNaPrimeiraColuna = dta_3_Segundo.Rows.Count > 0
        Dim dta4 = crvm.GetDAASucesso(0)
        Dim dta4_Segundo = crvm.GetDAASucesso(quantidadeAnosPrimeiroCiclo)
        ' Counts distinct class entries in the first block. For example, 9 distinct classes give
        ' True and 10 give False. The result feeds the "MenosDeDezTurmas" formula.
        Dim menosDeDezTurmas = crvm.GetTurmasDoAno(0).Distinct().Count() <= 9
        Dim dta5 = crvm.GetDAAInsucesso(0)
        Dim dta6 = crvm.GetDAAInsucesso2(0)
        Dim dta6_segundo = crvm.GetDAAInsucesso2(quantidadeAnosPrimeiroCiclo)
        Dim dta6Totais_Primeiro = crvm.GetDAAInsucesso2Totais(0)
        Dim dta6Totais_Segundo = crvm.GetDAAInsucesso2Totais(quantidadeAnosPrimeiroCiclo)
        Dim dta6Percentagem_Primeiro = crvm.GetDAAInsucesso2Percentagens(0)
        Dim dta6Percentagem_Segundo = crvm.GetDAAInsucesso2Percentagens(quantidadeAnosPrimeiroCiclo)
        Dim dtaChart = crvm.ChartToTable(crvm.GetChart, "grafico")
        Dim dt7Tabela = crvm.GetDNT()
        Dim dt7Totais = crvm.GetDNTTotais()
        Dim dt_Statistics = crvm.GetGtatistcsDAAno(0)
        Dim dt_Statistics_2 = crvm.GetGtatistcsDAAno(quantidadeAnosPrimeiroCiclo)
        Dim dt8 = crvm.GetMaiorHabiPaisAno(0)
        Dim dt8_2 = crvm.GetMaiorHabiPaisAno(quantidadeAnosPrimeiroCiclo)
        Dim dt9 = crvm.GetMenorHabiPaisAno(0)
        Dim dt9_2 = crvm.GetMenorHabiPaisAno(quantidadeAnosPrimeiroCiclo)
        Dim dt10Primeiro = crvm.GetHabiEEAno(0)
        Dim dt10Segundo = crvm.GetHabiEEAno(quantidadeAnosPrimeiroCiclo)
        Dim dt11 = crvm.GetDistGenero(0)
        Dim dt11_segundo = crvm.GetDistGenero(quantidadeAnosPrimeiroCiclo)
        crvm.DaPercentagemPorNotaAno()
        Dim dt12 = crvm.GetDistEscalao(0)
        Dim dt12_segundo = crvm.GetDistEscalao(quantidadeAnosPrimeiroCiclo)
        Dim graficoDL54 = crvm.GetGraficoDL54Ano()
        Dim appHelper As ApplicationHelper = ApplicationHelper.GetFromApplication


        ' Both templates go through the same binding code below. The subreport names must
        ' therefore exist in both, apart from Sub8 and Sub8_a, which are bound only outside the
        ' first cycle.
        Dim crRpt = If(Not ens, CType(New EB136_RelatorioFinalPeriodo, ReportClass), CType(New EB136_RelatorioFinalPeriodoPrimeiroCiclo, ReportClass))



        ' The Using block disposes the report even if binding or export throws. The exported
        ' stream is returned after Close.
        Using crRpt

            ' The school year text comes from the session seen through the new DTOReport.
            Me.FillInfoReport(crRpt, crvm.GetNomePeriodo(), ano.NomeReduzido, nomeEscola, dd.MySession.AnoLectivo.Texto)
            crRpt.Subreports("Sub1").Database.Tables(0).SetDataSource(dta1)
            FillTotaisGetDAD1(crRpt, listDAD1Percentagems.ToArray)
            FillNotas(crRpt, crvm.GetListaDeNotas.ToArray())
            crRpt.Subreports("Sub2").Database.Tables(0).SetDataSource(dta2)

            ' The tuple is passed with Item2 as success and Item1 as insuccess, matching the
            ' parameter order of FillPercenetagemSucessoInsucesso.
            FillPercenetagemSucessoInsucesso(crRpt, lDta2Percentagems.Item2, lDta2Percentagems.Item1)
            crRpt.Subreports("Sub3").Database.Tables(0).SetDataSource(dta3)
            crRpt.Subreports("Sub3_a").Database.Tables(0).SetDataSource(dta_3_Segundo)
            crRpt.Subreports("Sub4").Database.Tables(0).SetDataSource(dta4)
            crRpt.Subreports("Sub4_a").Database.Tables(0).SetDataSource(dta4_Segundo)
            crRpt.Subreports("Sub5").Database.Tables(0).SetDataSource(dta5)
            crRpt.Subreports("Sub5_a").Database.Tables(0).SetDataSource(dta6)
            ' Each Sub5 table gets its percentage formulas and then its global totals, for the
            ' first class block (Sub5_a) and for the second (Sub5_b).
            FillDT6Percente(crRpt, "Sub5_a", dta6Percentagem_Primeiro)
            FillDT6Glogal(crRpt, "Sub5_a", dta6Totais_Primeiro)
            crRpt.Subreports("Sub5_b").Database.Tables(0).SetDataSource(dta6_segundo)
            FillDT6Percente(crRpt, "Sub5_b", dta6Percentagem_Segundo)
            FillDT6Glogal(crRpt, "Sub5_b", dta6Totais_Segundo)
            crRpt.Subreports("Sub6").Database.Tables(0).SetDataSource(dtaChart)
            crRpt.Subreports("Sub7").Database.Tables(0).SetDataSource(dt7Tabela)
            If Not ens Then
                crRpt.Subreports("Sub8").Database.Tables(0).SetDataSource(dt_Statistics)
                crRpt.Subreports("Sub8_a").Database.Tables(0).SetDataSource(dt_Statistics_2)
            End If

            crRpt.Subreports("Sub9").Database.Tables(0).SetDataSource(dt8)
            crRpt.Subreports("Sub9_a").Database.Tables(0).SetDataSource(dt8_2)
            crRpt.Subreports("Sub10").Database.Tables(0).SetDataSource(dt9)
            crRpt.Subreports("Sub10_a").Database.Tables(0).SetDataSource(dt9_2)
            crRpt.Subreports("Sub10_b").Database.Tables(0).SetDataSource(dt10Primeiro)
            crRpt.Subreports("Sub10_b_2").Database.Tables(0).SetDataSource(dt10Segundo)
            crRpt.Subreports("Sub11").Database.Tables(0).SetDataSource(dt11)
            crRpt.Subreports("Sub11_a").Database.Tables(0).SetDataSource(dt11_segundo)
            crRpt.Subreports("Sub11_b").Database.Tables(0).SetDataSource(dt12)
            crRpt.Subreports("Sub11_b2").Database.Tables(0).SetDataSource(dt12_segundo)
            FillPercentagemNegativas(crRpt, dt7Totais)
            FillGlobal(crRpt, "Sub3", listGLobalAsNumericsPrimeiro.ToArray())
            FillGlobal(crRpt, "Sub3_a", listGLobalAsNumericsSegundo.ToArray())
            FillGlobal(crRpt, "Sub4", dta3_global_Sucesso_Primeiro.ToArray)
            FillGlobal(crRpt, "Sub4_a", dta3_global_Sucesso_Segundo.ToArray)
            FillGlobalInsucesso(crRpt, "Sub5", listTotalPercentInsucesso.ToArray())
            ' Class headers for Sub3 to Sub5_a, with Sub8 added outside the first cycle. The next
            ' line does the same for the second-block subreports.
            FillNomeTurmas(crvm.GetTurmasString(0), quantidadeAnosPrimeiroCiclo, crRpt, If(ens, New String() {"Sub3", "Sub4", "Sub5", "Sub5_a"}, New String() {"Sub3", "Sub4", "Sub5", "Sub5_a", "Sub8"}))
            FillNomeTurmas(crvm.GetTurmasString(quantidadeAnosPrimeiroCiclo), quantidadeAnosPrimeiroCiclo, crRpt, If(ens, New String() {"Sub3_a", "Sub4_a", "Sub5_b"}, New String() {"Sub3_a", "Sub4_a", "Sub5_b", "Sub8_a"}))

            ' These subreports get class headers plus a "Total" column and a "Média" or "%
            ' Sucesso" column, chosen by ens.
            FillNomeTurmasComMedia(crvm.GetTurmasString(0), quantidadeAnosPrimeiroCiclo, crRpt, {"Sub9", "Sub10", "Sub11", "Sub10_b", "Sub11_b"}, ens)
            FillNomeTurmasComMedia(crvm.GetTurmasString(quantidadeAnosPrimeiroCiclo), quantidadeAnosPrimeiroCiclo, crRpt, {"Sub9_a", "Sub10_a", "Sub11_a", "Sub10_b_2", "Sub11_b2"}, ens)
            FillMedias(crvm.GetListaDeMedias(0), quantidadeAnosPrimeiroCiclo, crRpt, {"Sub9", "Sub10", "Sub11", "Sub10_b", "Sub11_b"})
            FillMedias(crvm.GetListaDeMedias(quantidadeAnosPrimeiroCiclo), quantidadeAnosPrimeiroCiclo, crRpt, {"Sub9_a", "Sub10_a", "Sub11_a", "Sub10_b_2", "Sub11_b2"})
            crRpt.SetFormula("MaisDeDozeTurmas", mostrarAnosNaPrimeiraColuna)
            crRpt.SetFormula("MenosDeDezTurmas", menosDeDezTurmas)
            Dim categoriasAvaliacao = crvm.GetCategoriasAvaliacao
            Dim gamasucesso = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.Sucesso, categoriasAvaliacao, " - ")
            Dim gamaInsucesso = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.Insucesso, categoriasAvaliacao, " - ")
            ' The insuccess range goes before the success range, as the helper takes them in that
            ' order. Both are built from the model's evaluation categories joined with " - ".
            crvm.FillGamasSucessoInsucesso(crRpt, "Sub2", gamaInsucesso, gamasucesso)

            dd.FillHeader(crRpt.Subreports("Header"))
            dd.FillFooter(crRpt.Subreports("Footer"), NomeReduzidoRelatorio)
            crRpt.SetFormula("Presidente", appHelper.Escola.NomeOrgaoGestao)
            crvm.FillChartDL54Ano(crRpt, graficoDL54)
            ' Export happens after every subreport and formula is set, because values set
            ' afterwards would not be in the stream.
            Dim retorno = crRpt.ExportToStream(tipo)
            crRpt.Close()
            Return retorno
        End Using
    End Function

    ''' <summary>
    ''' Fills the main report's title formulas. The year name gets " Ano" appended, so "5º" would
    ''' print as "5º Ano".
    ''' </summary>
    Public Sub FillInfoReport(ByVal crRpt As ReportClass, periodo As String, nomeAno As String, nomeEscola As String, anoletivo As String)
        crRpt.SetFormula("AnoEscolar", nomeAno & " Ano")
        crRpt.SetFormula("NomeEscola", nomeEscola)
        crRpt.SetFormula("Periodo", periodo)
        crRpt.SetFormula("AnoLectivo", anoletivo)
    End Sub

    Public Sub FillPercenetagemSucessoInsucesso(ByVal crRpt As ReportClass, succes As String, insucses As String)
        crRpt.Subreports("Sub2").SetFormula("PercentInsucesso", insucses)
        crRpt.Subreports("Sub2").SetFormula("PercentSucesso", succes)
    End Sub

    ''' <summary>
    ''' Maps the seven tuple items in order to the Sub7 percentage formulas, from zero up to more
    ''' than five.
    ''' </summary>
    Public Sub FillPercentagemNegativas(ByVal crRpt As ReportClass, l As Tuple(Of String, String, String, String, String, String, String))
        crRpt.Subreports("Sub7").SetFormula("PercentZero", l.Item1)
        crRpt.Subreports("Sub7").SetFormula("PercentUm", l.Item2)
        crRpt.Subreports("Sub7").SetFormula("PercentDois", l.Item3)
        crRpt.Subreports("Sub7").SetFormula("PercentTres", l.Item4)
        crRpt.Subreports("Sub7").SetFormula("PercentQuatro", l.Item5)
        crRpt.Subreports("Sub7").SetFormula("PercentCinco", l.Item6)
        crRpt.Subreports("Sub7").SetFormula("PercentMaisDeCinco", l.Item7)
    End Sub

    ''' <summary>
    ''' Needs at least five grade labels. Items 0 to 4 fill Classif1 to Classif5, and a shorter
    ''' array throws IndexOutOfRangeException.
    ''' </summary>
    Public Sub FillNotas(ByVal crRpt As ReportClass, l As String())
        crRpt.Subreports("Sub1").SetFormula("Classif1", l(0))
        crRpt.Subreports("Sub1").SetFormula("Classif2", l(1))
        crRpt.Subreports("Sub1").SetFormula("Classif3", l(2))
        crRpt.Subreports("Sub1").SetFormula("Classif4", l(3))
        crRpt.Subreports("Sub1").SetFormula("Classif5", l(4))
    End Sub

    ''' <summary>
    ''' Needs twelve values. Item i fills Global(i+1), and a zero becomes an empty string so the
    ''' cell prints blank: {3.5, 0, ...} gives Global1 = 3.5 and Global2 = "".
    ''' </summary>
    Public Sub FillGlobal(ByVal crRpt As ReportClass, subReport As String, l As Double())
        crRpt.Subreports(subReport).SetFormula("Global1", If(l(0) = 0, "", l(0)))
        crRpt.Subreports(subReport).SetFormula("Global2", If(l(1) = 0, "", l(1)))
        crRpt.Subreports(subReport).SetFormula("Global3", If(l(2) = 0, "", l(2)))
        crRpt.Subreports(subReport).SetFormula("Global4", If(l(3) = 0, "", l(3)))
        crRpt.Subreports(subReport).SetFormula("Global5", If(l(4) = 0, "", l(4)))
        crRpt.Subreports(subReport).SetFormula("Global6", If(l(5) = 0, "", l(5)))
        crRpt.Subreports(subReport).SetFormula("Global7", If(l(6) = 0, "", l(6)))
        crRpt.Subreports(subReport).SetFormula("Global8", If(l(7) = 0, "", l(7)))
        crRpt.Subreports(subReport).SetFormula("Global9", If(l(8) = 0, "", l(8)))
        crRpt.Subreports(subReport).SetFormula("Global10", If(l(9) = 0, "", l(9)))
        crRpt.Subreports(subReport).SetFormula("Global11", If(l(10) = 0, "", l(10)))
        crRpt.Subreports(subReport).SetFormula("Global12", If(l(11) = 0, "", l(11)))
    End Sub

    ''' <summary>
    ''' Sets all twelve Global formulas of the named subreport to 0.
    ''' </summary>
    Public Sub FillGlobalVazio(ByVal crRpt As ReportClass, subReport As String)
        crRpt.Subreports(subReport).SetFormula("Global1", 0)
        crRpt.Subreports(subReport).SetFormula("Global2", 0)
        crRpt.Subreports(subReport).SetFormula("Global3", 0)
        crRpt.Subreports(subReport).SetFormula("Global4", 0)
        crRpt.Subreports(subReport).SetFormula("Global5", 0)
        crRpt.Subreports(subReport).SetFormula("Global6", 0)
        crRpt.Subreports(subReport).SetFormula("Global7", 0)
        crRpt.Subreports(subReport).SetFormula("Global8", 0)
        crRpt.Subreports(subReport).SetFormula("Global9", 0)
        crRpt.Subreports(subReport).SetFormula("Global10", 0)
        crRpt.Subreports(subReport).SetFormula("Global11", 0)
        crRpt.Subreports(subReport).SetFormula("Global12", 0)
    End Sub


    ''' <summary>
    ''' Same zero-to-blank rule as FillGlobal, but only Global1 to Global9 are filled, so an array
    ''' of nine values is enough.
    ''' </summary>
    Public Sub FillGlobalInsucesso(ByVal crRpt As ReportClass, subReport As String, l As Double())
        crRpt.Subreports(subReport).SetFormula("Global1", If(l(0) = 0, "", l(0)))
        crRpt.Subreports(subReport).SetFormula("Global2", If(l(1) = 0, "", l(1)))
        crRpt.Subreports(subReport).SetFormula("Global3", If(l(2) = 0, "", l(2)))
        crRpt.Subreports(subReport).SetFormula("Global4", If(l(3) = 0, "", l(3)))
        crRpt.Subreports(subReport).SetFormula("Global5", If(l(4) = 0, "", l(4)))
        crRpt.Subreports(subReport).SetFormula("Global6", If(l(5) = 0, "", l(5)))
        crRpt.Subreports(subReport).SetFormula("Global7", If(l(6) = 0, "", l(6)))
        crRpt.Subreports(subReport).SetFormula("Global8", If(l(7) = 0, "", l(7)))
        crRpt.Subreports(subReport).SetFormula("Global9", If(l(8) = 0, "", l(8)))
    End Sub

    ''' <summary>
    ''' Each dictionary key is used directly as a formula name in the subreport, and its value is
    ''' converted to Decimal before it is set.
    ''' </summary>
    Public Sub FillDT6Percente(ByVal crRpt As ReportClass, subReportName As String, dados As Dictionary(Of String, Double))
        Dim sb As ReportDocument = crRpt.Subreports(subReportName)
        For Each kvp As KeyValuePair(Of String, Double) In dados
            sb.SetFormula(kvp.Key, CDec(kvp.Value))
        Next
    End Sub

    ''' <summary>
    ''' Same as FillDT6Percente, but the values are set as strings without conversion.
    ''' </summary>
    Public Sub FillDT6Glogal(ByVal crRpt As ReportClass, subReportName As String, dados As Dictionary(Of String, String))
        Dim sb As ReportDocument = crRpt.Subreports(subReportName)
        For Each kvp As KeyValuePair(Of String, String) In dados
            sb.SetFormula(kvp.Key, kvp.Value)
        Next
    End Sub


    ''' <summary>
    ''' Fills TotalNota1 to TotalNota5 of Sub1 from d(0) to d(4), so d needs at least five entries.
    ''' </summary>
    Public Sub FillTotaisGetDAD1(ByVal crRpt As ReportClass, d As String())
        Dim sb As ReportDocument = crRpt.Subreports("Sub1")
        For x As Integer = 1 To 5
            sb.SetFormula("TotalNota" & x, d(x - 1))
        Next

    End Sub


    ''' <summary>
    ''' Same five TotalNota formulas, written to Sub7.
    ''' </summary>
    Public Sub FillPercentagemSub7(ByVal crRpt As ReportClass, d As String())
        Dim sb As ReportDocument = crRpt.Subreports("Sub7")
        For x As Integer = 1 To 5
            sb.SetFormula("TotalNota" & x, d(x - 1))
        Next
    End Sub

    ''' <summary>
    ''' For each subreport, fills Turma1 up to TurmaN (N = numeroMaxinoTurma) with class names, then
    ''' blanks the slots left over and labels Turma14 "Global". For example, 3 classes with N = 12
    ''' give Turma1 to Turma3 named and Turma4 to Turma12 set to "". Classes beyond N are dropped.
    ''' </summary>
    Public Sub FillNomeTurmas(turmas As List(Of String), numeroMaxinoTurma As Integer, ByVal crRpt As ReportClass, subReportNames As String())
        Dim count As Integer = 1
        Dim numeroDepaginas As Integer = numeroMaxinoTurma - turmas.Count
        For Each s As String In subReportNames
            For Each nomeTurma As String In turmas
                ' Only the text before the first "#" is shown, so "5A#77" prints as "5A". A name
                ' with no "#" is used whole.
                Dim nome = nomeTurma.Split("#")(0)
                If count <= numeroMaxinoTurma Then
                    crRpt.Subreports(s).SetFormula("Turma" & count, nome)
                    count += 1
                Else
                    Exit For
                End If
            Next

            ' The padding loop stops as soon as count passes the maximum, so it writes only the
            ' empty slots.
            For i As Integer = 1 To numeroMaxinoTurma
                If count <= numeroMaxinoTurma Then
                    crRpt.Subreports(s).SetFormula("Turma" & count, "")
                    count += 1
                Else
                    Exit For
                End If
            Next
            crRpt.Subreports(s).SetFormula("Turma14", "Global")
            ' The counter is reset so the next subreport starts again at Turma1.
            count = 1
        Next
    End Sub
    ''' <summary>
    ''' Uses the same fill-and-pad rule as FillNomeTurmas. It then labels Turma13 "Total" and
    ''' Turma14 with "% Sucesso" when the flag is set, or "Média" otherwise.
    ''' </summary>
    Public Sub FillNomeTurmasComMedia(turmas As List(Of String), numeroMaxinoTurma As Integer, ByVal crRpt As ReportClass, subReportNames As String(), percSucessoEmVezMedia As Boolean)
        Dim count As Integer = 1
        Dim numeroDepaginas As Integer = numeroMaxinoTurma - turmas.Count
        For Each s As String In subReportNames
            For Each nomeTurma As String In turmas
                Dim nome = nomeTurma.Split("#")(0)
                If count <= numeroMaxinoTurma Then
                    crRpt.Subreports(s).SetFormula("Turma" & count, nome)
                    count += 1
                Else
                    Exit For
                End If
            Next

            For i As Integer = 1 To numeroMaxinoTurma
                If count <= numeroMaxinoTurma Then
                    crRpt.Subreports(s).SetFormula("Turma" & count, "")
                    count += 1
                Else
                    Exit For
                End If
            Next
            crRpt.Subreports(s).SetFormula("Turma13", "Total")
            If percSucessoEmVezMedia Then
                crRpt.Subreports(s).SetFormula("Turma14", "% Sucesso")
            Else
                crRpt.Subreports(s).SetFormula("Turma14", "Média")
            End If
            count = 1
        Next
    End Sub
    ''' <summary>
    ''' Fills Med1 up to MedN per subreport with the same fill-and-pad rule used for the class
    ''' names, so averages line up with the Turma columns.
    ''' </summary>
    Public Sub FillMedias(medias As List(Of String), numeroMaxinoTurma As Integer, ByVal crRpt As ReportClass, subReportNames As String())
        Dim count As Integer = 1
        Dim numeroDepaginas As Integer = numeroMaxinoTurma - medias.Count
        For Each s As String In subReportNames
            For Each media As String In medias
                ' The string is compared with the number 0 through VB conversion, so a value of
                ' "0" prints blank. The conversion needs each string to be numeric.
                Dim nome = If(media = 0, "", media)
                If count <= numeroMaxinoTurma Then
                    crRpt.Subreports(s).SetFormula("Med" & count, nome)
                    count += 1
                Else
                    Exit For
                End If
            Next

            For i As Integer = 1 To numeroMaxinoTurma
                If count <= numeroMaxinoTurma Then
                    crRpt.Subreports(s).SetFormula("Med" & count, "")
                    count += 1
                Else
                    Exit For
                End If
            Next
            count = 1
        Next
    End Sub

End Class
