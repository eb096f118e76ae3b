' Builds the first-cycle end-of-period class report with Crystal Reports and delivers it as one
' merged PDF or as a zip of Word documents. In the interactive path, Print() checks the school NIF
' and the class selection, then opens a pre-print dialog that calls back Print(PrePrintDTO). That
' callback expands each class into one entry per school year and runs Imprime on an async task,
' with Finish as its follow-up. Imprime fills modelosdic with one view model per year, and Finish
' reads it, so Imprime must run first. FazReport fills every subreport for one class and year and
' exports it to a stream, and Finish merges or zips those streams. The shared GetReport does the
' same without any UI for given class ids and periods.
Imports Chart
Imports Chart.Pictures
Imports DataWareHouse
Imports DataWareHouse.QuadroMedia
Imports ICSharpCode.SharpZipLib.Zip
Imports InovarAlunos.EmbeddedResources
Imports InovarMais.Core
Imports InovarMais.Core.DAL.Interfaces
Imports InovarMais.Core.Helpers
Imports InovarMais.Core.Web
Imports InovarServices
Imports GizmoxWebClient = Gizmox.WebGUI.Forms.Client.GizmoxWebClient
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports System.Linq
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports InovarServices.CrystalReportsExtensions
Imports ServiceStack.Text
Imports CaracterizacaoDAD = DL54.CaracterizacaoDAD
Imports InovarServices.ModelosDeInstrumentosDeAvaliacao
Imports ICSharpCode.SharpZipLib.Core

Public Class EB135priWH
    Inherits ButtonReport
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses how Finish delivers the output: True downloads the file through SendFile, False
    ''' publishes an ImprimeRelatorio message on the bus instead.
    ''' </summary>
    Private _send As Boolean = True

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF

    Private mPressisence As InovarServices.NewModelPersistence

    Sub New()
        Me.ButtonText = EnsinoBasico.PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB135a")
        Me.ButtonToolTip = "Relatório de final de período."

        ' A button click starts the parameterless Print, which validates the input before any
        ' report work begins.
        Me.SetActionToPrintClick(AddressOf Me.Print)
    End Sub
    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' This short name is used for the downloaded file name, the published message and the
            ' report footer.
            Return EnsinoBasico.PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property


    ''' <summary>
    ''' Stores the delivery mode first, because Finish reads _send only after the async task
    ''' completes.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Primeiro_Ciclo}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded member gets an entry set to False, so callers can index any value,
    ''' and only TurmasAno is switched on.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of EnsinoBasico.ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of EnsinoBasico.ReportDataNeeded, Boolean)
            For Each val As EnsinoBasico.ReportDataNeeded In [Enum].GetValues(GetType(EnsinoBasico.ReportDataNeeded))
                res.Item(val) = False
            Next
            res.Item(ReportDataNeeded.TurmasAno) = True
            Return res
        End Get
    End Property
    ''' <summary>
    ''' The NIF is checked twice, once from the application helper and once from the
    ''' ApplicationSession bound to this SessionId, and both must be numeric.
    ''' </summary>
    Private Sub Print()
        If Not IsNumeric(ApplicationHelper.GetFromApplication.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o nif da escola definido.")
            Exit Sub
        End If
        Dim sh = SessionHelper.GetFromSession
        Dim app As New ApplicationSession(Me.SessionId)
        If Not IsNumeric(app.App.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o nif da escola definido.")
            Exit Sub
        End If
        If sh.Report.ListaTurmasRelatorioFinalDePeriodoTurma.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' The result picks the semester or period variant of the pre-print options for the
        ' session's academic year.
        Dim status = EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(sh.AnoLectivo.Inteiro)

        ' The dialog calls back with the user's choices (period, moment, format, extension, merit
        ' and moral settings) as a PrePrintDTO.
        PrePrint.Open(AddressOf Me.Print, If(status, PrePrint.Opcao.EB135_SEMESTRES, PrePrint.Opcao.EB135_PERIODOS), PrePrint.Opcao.PDF_DOC)
    End Sub
    Private _extensao As String
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    ''' <summary>
    ''' Format and extension are kept in fields because Finish runs later, on task completion, and
    ''' needs them there.
    ''' </summary>
    Public Sub Print(data As PrePrintDTO)
        _extensao = data.Extensao
        _tipo = data.Formato
        Dim sh = SessionHelper.GetFromSession
        If sh.Report.ListaTurmasRelatorioFinalDePeriodoTurma.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        Dim lListaDasTurmas = New List(Of DTOTurmas)()
        Dim ls As New List(Of Integer)

        ' A class spanning several years becomes several entries, e.g. a class with years 3 and 4
        ' yields two clones with FK_Ano 3 and 4. DeepClone keeps the session's selected entry
        ' unchanged when FK_Ano is set.
        For Each st In sh.Report.ListaTurmasRelatorioFinalDePeriodoTurma
            Dim lniveis = InovarServices.EnsinoBasico.MatriculaService.DaNiveisDaTurma(st.PK_Turma)
            For Each year As Integer In lniveis
                Dim val = st.DeepClone
                val.FK_Ano = year
                lListaDasTurmas.Add(val)
                ls.Add(year)
            Next
        Next
        ' Combines the chosen period and moment into the period enum that the view models use.
        Dim periodo = CRViewModelDataWareHousingBase.GetPeriodoEnum(data.Periodo, data.Momento)
        Dim crVM As New CrViewModelDTOTurmas With {.IDAnoEscolarRelatorioTurmas = sh.Report.IDAnoEscolarRelatorioTurmas,
                                                   .Periodo = periodo,
                                                   .LTurmas = lListaDasTurmas, .PrePrintConfis = data}
        Dim t As New ASyncTask(300, "", Nothing)
        ' Imprime is the task body and Finish its continuation, both receiving the same crVM, so
        ' the dictionary built by Imprime is ready when Finish reads it.
        t.Run(AddressOf Imprime, crVM, AddressOf Finish, crVM)
    End Sub
    ''' <summary>
    ''' Returns Nothing when the period list is null or empty, when no classes are found, or when no
    ''' document was produced. Otherwise it returns one document per class, year and period.
    ''' </summary>
    Public Shared Function GetReport(ByVal idsTurmas As List(Of Integer), periodos As List(Of PeriodoEB135), formato As InovarMais.Core.Shared.DownloadContentType, dtoReport As DTOReport) As Byte()

        If periodos Is Nothing OrElse Not periodos.Any() Then Return Nothing


        ' Classes are looked up for the academic year of the caller's session.
        Dim lListaDasTurmas As List(Of DTOTurmas) = (New TurmaService).DaListaTurmas(idsTurmas, dtoReport.MySession.AnoLectivo.Inteiro, False)

        If lListaDasTurmas.IsNullOrEmpty Then Return Nothing

        Dim lTurmas = New List(Of DTOTurmas)
        For Each st In lListaDasTurmas
            Dim lniveis = InovarServices.EnsinoBasico.MatriculaService.DaNiveisDaTurma(st.PK_Turma)
            For Each year As Integer In lniveis
                Dim val = st.DeepClone
                val.FK_Ano = year
                lTurmas.Add(val)
            Next
        Next


        ' Only PDF maps to PortableDocFormat; every other format produces a Word document.
        Dim tipo As ExportFormatType = If(formato = InovarMais.Core.Shared.DownloadContentType.PDF, ExportFormatType.PortableDocFormat, ExportFormatType.WordForWindows)

        Dim lrodaels As New List(Of System.IO.Stream)
        ' An instance is needed because FazReport and the footer name are instance members.
        Dim rep = New EB135priWH
        For Each turmadto In lTurmas
            ' The model is created with the first period and a zero merit mark. FazReport later
            ' replaces the merit mark from the class configuration.
            Dim crv = New CRViewModelDataWareHousingPrimeiroCiclo(DW.TipoEnsino.EnsinoBasico, DW.LevelEnum.GetLevelByID(turmadto.FK_Ano), dtoReport.MySession.AnoLectivo.Inteiro, periodos.First, dtoReport.MyApp.Escola.Acores, dtoReport.MyApp.Escola.NIF, 0.0, False)
            For Each p In periodos
                ' Documents are ordered by class, then by period, e.g. 2 class entries and 3
                ' periods give 6 streams.
                crv.ChangePeriodo(p)
                lrodaels.Add(rep.FazReport(dtoReport, crv, turmadto.PK_Turma, turmadto.FK_Ano, turmadto.NomeEscola, tipo))
            Next

        Next
        If Not lrodaels.Any() Then Return Nothing
        ' PDFs are merged into one document; Word streams are zipped, each with a ".doc"
        ' extension.
        Return If(formato = InovarMais.Core.Shared.DownloadContentType.PDF, Utils.JuntarVariosPDFsNumSo(Nothing, lrodaels, False), Zip.CompressStreamsToByteArray(lrodaels, ".doc"))
    End Function

    Dim _lpdf As New List(Of System.IO.Stream)
    Private Sub Finish(d As CrViewModelDTOTurmas)

        Dim nomeAno = (New CurriculosServiceNovoLayout).DaNomeAnoEscolarByIDAno(d.IDAnoEscolarRelatorioTurmas)

        ' FazReport reads session, application, header and footer data from this object.
        Dim dtoReport As New DTOReport

        Dim tipo As ExportFormatType = If(_tipo = InovarMais.Core.Shared.DownloadContentType.PDF, ExportFormatType.PortableDocFormat, ExportFormatType.WordForWindows)

        For Each t In d.LTurmas
            ' The lookup by FK_Ano succeeds because Imprime created one model for each distinct
            ' year in this same LTurmas list.
            _lpdf.Add(FazReport(dtoReport, modelosdic(t.FK_Ano), t.PK_Turma, t.FK_Ano, t.NomeEscola, tipo))
        Next

        ' Only an empty class list leads here, since FazReport returns one stream per class entry.
        If _lpdf.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If
        Dim output = If(_tipo = InovarMais.Core.Shared.DownloadContentType.PDF, Utils.JuntarVariosPDFsNumSo(Me, _lpdf, False), Zip.CompressStreamsToByteArray(_lpdf, ".doc"))
        ' Keeps the result available through the PDF property for callers that do not download it.
        _pdf = output
        If _send Then
            SendFile(output, Me.NomeReduzidoRelatorio & _extensao, _tipo)

        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, output, Me.NomeReduzidoRelatorio, _extensao, _tipo))
        End If
        _lpdf.Clean
    End Sub
    ''' <summary>
    ''' Maps a year id to its view model. Classes of the same year share one model, so FazReport
    ''' resets the merit and moral settings on it before each class.
    ''' </summary>
    Private modelosdic As New Dictionary(Of Integer, CRViewModelDataWareHousingPrimeiroCiclo)
    Private _erro As String
    Private Sub Imprime(d As CrViewModelDTOTurmas)
        ' Cleared so that models from an earlier print on this button are not reused.
        modelosdic.Clear()
        For Each y In (From x In d.LTurmas Select x.FK_Ano).Distinct
            ' Merit and moral values from the dialog seed the model, but FazReport overrides both
            ' with each class's saved configuration.
            Dim crVM = New CRViewModelDataWareHousingPrimeiroCiclo(DW.TipoEnsino.EnsinoBasico, DW.LevelEnum.GetLevelByID(y),
                                                                    d.MySession.AnoLectivo.Inteiro, d.Periodo, d.MyApp.Escola.Acores, d.MyApp.Escola.NIF, d.PrePrintConfis.NotaMerito, d.PrePrintConfis.Moral)

            modelosdic.Item(y) = crVM
        Next
    End Sub

    ''' <summary>
    ''' Fills every subreport of one report for a single class and year and returns the exported
    ''' stream.
    ''' </summary>
    Private Function FazReport(param As DTOReport, crv As CRViewModelDataWareHousingPrimeiroCiclo, idTurma As Integer, idAnoEscolar As Integer, nomeEscola As  String, tipo As ExportFormatType) As System.IO.Stream

        Dim applicationSession = param.MySession

        Dim iLvl = InovarServices.InstrumentosDeAvaliacao.GetIDNivelEnsinoTurma(idTurma, InovarMais.Core.Shared.AppItem.EnsinoBasico)

        Dim cc = CType(New DadosExtraTurmaService, IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaEstatistica)(idTurma)
        ' The default merit mark is 4.0 for the 1-5 scale and 16.5 when the class level uses 0-20
        ' marks. The default applies only while the class configuration has not been saved
        ' (Gravado false); a saved MediaMerito is used as is.
        Dim notaMerito As Double = 4.0
        If NivelDeEnsino.NiveisQueUsamNotasZeroVinte.SelectMany(Function(x) x.NiveisMisicorrespondentes).Contains(iLvl) Then
            notaMerito = 16.5
        End If
        If Not cc.Gravado Then
            cc.MediaMerito = notaMerito
        End If

        crv.SetNotaMerito(cc.MediaMerito)
        crv.SetVisibilidadeMoral(cc.ContaMoral)
        Dim app = param.MyApp
        Dim yy = DW.LevelEnum.GetLevelByID(idAnoEscolar)
        Dim pp = crv.GetNomePeriodo()

        ' Statistics are initialised for the class before the data getters below are called.
        crv.InitEstatDL54(idTurma, InovarMais.Core.Shared.AppItem.EnsinoBasico)

        Dim Alineas_EB1 = New AlineasHelper

        Using rpt As New EB135_RelatorioFinalPeriodoPrimeiroCiclo

            Dim nt As String = (New TurmaService).DaNomeTurmaComAnoPrimeiroCiclo(idTurma)
            crv.FillInfoReport(rpt, nt, pp, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)

            rpt.Subreports.Item("EB135_SubA").Database.Tables(0).SetDataSource(crv.GetDAD1(idTurma))
            crv.FillNotas(rpt, crv.GetListaDeNotas.ToArray)
            crv.FillPercents(rpt, crv.GetDAD2(idTurma))
            crv.FillChartNotas(rpt, crv.GetGraficoIntervaloNotas(idTurma))
            crv.FillInfoSubReport(rpt, "EB135_SubB", nt, pp, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)

            ' The per-subject absence setting changes the tables GetDAA builds and is also passed
            ' to both SubC subreports as a formula.
            Dim ppor As Boolean = (New PDAsService).GetConf_Implementation(idTurma).PorDisciplina
            Dim tabelas As DataTable() = crv.GetDAA(idTurma, ppor)
            rpt.Subreports.Item("EB135_SubC").Database.Tables(0).SetDataSource(tabelas(0))
            ' A single table feeds both SubC and SubC_2, and EscondeSubC_2 then hides the copy.
            ' With two or more tables the second goes to SubC_2, and any further tables are not
            ' shown.
            If tabelas.Count = 1 Then
                rpt.Subreports.Item("EB135_SubC_2").Database.Tables(0).SetDataSource(tabelas(0))
            End If
            If tabelas.Count > 1 Then
                rpt.Subreports.Item("EB135_SubC_2").Database.Tables(0).SetDataSource(tabelas(1))
            End If


            rpt.SetFormula("EscondeSubC_2", tabelas.Count = 1)
            crv.FillInfoSubReport(rpt, "EB135_SubC", nt, pp, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            Dim mmm = crv.GetTotalAlunosComNotasPorSexoString(idTurma)
            rpt.Subreports.Item("EB135_SubC").SetFormula("AlunosGenero", mmm)
            rpt.Subreports.Item("EB135_SubC_2").SetFormula("AlunosGenero", mmm)
            rpt.Subreports.Item("EB135_SubC").SetFormula("FaltasPorDisciplina", ppor)
            rpt.Subreports.Item("EB135_SubC_2").SetFormula("FaltasPorDisciplina", ppor)

            ' The same success totals fill the mark rows of both SubC and SubC_2.
            Dim dt1 = crv.GetDAASucessoTotais(idTurma, yy)

            Me.FillTabelaMedias(dt1, rpt)
            Me.FillTabelaMediasSegundaTabela(dt1, rpt)

            Dim dt As DataTable = crv.GetDAATotais(idTurma, yy)
            crv.FillTabelaMedias(dt, rpt, "EB135_SubCC")
            crv.PreencheTotais(dt, rpt, crv.GetTotalAlunosTurmaComNotas(idTurma), crv.GetTotalAlunosAnoComNotas)

            ' Subject codes are split between the tables: the first ones go to SubC and those
            ' beyond the maximum go to SubC_2.
            Dim lsiglas As List(Of String) = crv.GetListaDeSiglasDisciplinas(idTurma)
            FillNomeDisciplina(lsiglas, crv.GetNumeroMaximoDeDisciplinasNew(), rpt)
            FillNomeDisciplina2(lsiglas, crv.GetNumeroMaximoDeDisciplinasNew, rpt)

            rpt.Subreports.Item("EB135_SubF").Database.Tables(0).SetDataSource(crv.GetDetailsDAA(idTurma, Alineas_EB1))
            crv.FillInfoSubReport(rpt, "EB135_SubF", nt, pp, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)

            rpt.Subreports.Item("EB135_SubE").Database.Tables(0).SetDataSource(crv.GetDAD4(idTurma))

            rpt.Subreports.Item("EB135_Sub_c2").Database.Tables(0).SetDataSource(crv.getquadro6(idTurma, yy))
            crv.FillInfoSubReport(rpt, "EB135_Sub_c2", nt, pp, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)

            rpt.Subreports.Item("EB135_Sub_c3").Database.Tables(0).SetDataSource(crv.GetQuadro6_2(idTurma, yy))

            rpt.Subreports.Item("EB135_Sub_c4").Database.Tables(0).SetDataSource(crv.GetQuadro6_2_3(idTurma, yy))

            rpt.Subreports.Item("EB135_SubD").Database.Tables(0).SetDataSource(crv.GetQuadro6_3(idTurma, yy))

            rpt.Subreports.Item("EB135_SubD2").Database.Tables(0).SetDataSource(crv.GetQuadro6_3_2(idTurma, yy))
            ' These strings are the labels printed for the failure and success mark ranges.
            Dim insucesso = "1-2/I"
            Dim sucesso = "4-5/B-MB"
            crv.FillGamasSucessoInsucesso(rpt, sucesso, insucesso)
            rpt.Subreports.Item("EB135_Sub_a").Database.Tables(0).SetDataSource(crv.GetDAD3(idTurma))
            ' Header and footer subreports are found by their .rpt file names.
            param.FillHeader(rpt.Subreports("EB_Cabecalho_Oficial_1.rpt"))

            param.FillFooter(rpt.Subreports("Sub_EB_rodape_A4_vertical_3.rpt"), Me.NomeReduzidoRelatorio)
            ' The class director line is left blank, while the president line shows the school's
            ' management body name.
            rpt.DataDefinition.FormulaFields("DiretorTurma").Text = ToCrystal("", True)
            rpt.DataDefinition.FormulaFields("Presidente").Text = ToCrystal(app.Escola.NomeOrgaoGestao, True)
            crv.FillChartDL54(rpt, crv.GetGraficoDL54())


            ' The report is exported before Close, and the returned stream is used after the
            ' report is disposed.
            Dim output As System.IO.Stream = rpt.ExportToStream(tipo)

            rpt.Close()


            Return output

        End Using
    End Function

    ''' <summary>
    ''' Writes names into slots Disc1..Disc17 of SubC, then blanks the remaining slots up to the
    ''' maximum. For example, 3 names and a maximum of 17 give Disc1-3 filled and Disc4-17 empty.
    ''' The second loop stops on i rather than j.
    ''' </summary>
    Public Sub FillNomeDisciplina(ByVal disciplinas As List(Of String), ByVal numeroMaxinoDisciplinas As Integer, ByVal crRpt As EB135_RelatorioFinalPeriodoPrimeiroCiclo)
        Dim i As Integer = 1
        Dim a As Integer = numeroMaxinoDisciplinas - disciplinas.Count
        For Each d In disciplinas
            If i > 17 Then Exit For
            crRpt.Subreports.Item("EB135_SubC").SetFormula("Disc" & i, d)
            i += 1
        Next
        For j = 1 To numeroMaxinoDisciplinas


            If i > numeroMaxinoDisciplinas Then Exit For
            crRpt.Subreports.Item("EB135_SubC").SetFormula("Disc" & i, "")
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes the names past the maximum into SubC_2. For example, 20 names and a maximum of 17 put
    ''' names 18-20 in Disc1-3 and blank Disc4-17.
    ''' </summary>
    Public Sub FillNomeDisciplina2(ByVal disciplinas As List(Of String), ByVal numeroMaxinoDisciplinas As Integer, ByVal crRpt As EB135_RelatorioFinalPeriodoPrimeiroCiclo)
        Dim i As Integer = 1
        Dim a As Integer = numeroMaxinoDisciplinas - disciplinas.Skip(numeroMaxinoDisciplinas).Count
        For Each d In disciplinas.Skip(numeroMaxinoDisciplinas)
            If i > 17 Then Exit For
            crRpt.Subreports.Item("EB135_SubC_2").SetFormula("Disc" & i, d)
            i += 1
        Next
        For j = 1 To numeroMaxinoDisciplinas


            If i > numeroMaxinoDisciplinas Then Exit For
            crRpt.Subreports.Item("EB135_SubC_2").SetFormula("Disc" & i, "")
            i += 1
        Next
    End Sub

    ''' <summary>
    ''' Expects at least 3 rows and 18 columns: rows 0, 1 and 2 feed the MT, MA and D formulas,
    ''' columns 0-16 go to slots 1-17, and column 17 goes to the Media formulas.
    ''' </summary>
    Public Sub FillTabelaMedias(ByVal dt As DataTable, ByVal crRpt As EB135_RelatorioFinalPeriodoPrimeiroCiclo)
        Dim rpt As ReportDocument = crRpt.Subreports.Item("EB135_SubC")

        For i = 0 To 15
            rpt.SetFormula("MT" & i + 1, dt.Rows(0)(i))
            rpt.SetFormula("MA" & i + 1, dt.Rows(1)(i))
            rpt.SetFormula("D" & i + 1, dt.Rows(2)(i))
        Next
        rpt.SetFormula("MT" & 17, dt.Rows(0)(16))
        rpt.SetFormula("MA" & 17, dt.Rows(1)(16))
        rpt.SetFormula("D" & 17, dt.Rows(2)(16))
        rpt.SetFormula("MTMedia", dt.Rows(0)(17))
        rpt.SetFormula("MAMedia", dt.Rows(1)(17))
        rpt.SetFormula("DMedia", dt.Rows(2)(17))
    End Sub

    ''' <summary>
    ''' Writes the same columns 0-17 into SubC_2, so both tables show identical totals.
    ''' </summary>
    Public Sub FillTabelaMediasSegundaTabela(ByVal dt As DataTable, ByVal crRpt As EB135_RelatorioFinalPeriodoPrimeiroCiclo)
        Dim rpt As ReportDocument = crRpt.Subreports.Item("EB135_SubC_2")

        For i = 0 To 15
            rpt.SetFormula("MT" & i + 1, dt.Rows(0)(i))
            rpt.SetFormula("MA" & i + 1, dt.Rows(1)(i))
            rpt.SetFormula("D" & i + 1, dt.Rows(2)(i))
        Next
        rpt.SetFormula("MT" & 17, dt.Rows(0)(16))
        rpt.SetFormula("MA" & 17, dt.Rows(1)(16))
        rpt.SetFormula("D" & 17, dt.Rows(2)(16))
        rpt.SetFormula("MTMedia", dt.Rows(0)(17))
        rpt.SetFormula("MAMedia", dt.Rows(1)(17))
        rpt.SetFormula("DMedia", dt.Rows(2)(17))
    End Sub

End Class
