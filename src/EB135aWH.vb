' Builds the end-of-period class report as a Crystal report, one export per class, and delivers it
' as a single merged PDF or as a zip of Word documents. The interactive path runs Print() to
' validate and choose options, then Print(PrePrintDTO) and DoWork, and finally FinishWork. Print()
' hands years 1–4 and professional years 10–12 to other report buttons. DoWork fills _lpdf on a
' progress-bar task, and FinishWork, run when that task ends, reads _lpdf, _erros, _tipo and
' _extensao. The shared GetReport runs the same FazReport synchronously for several classes and
' periods.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports System.IO
Imports InovarDal.DataStruct

Public Class EB135aWH
    Inherits ButtonReport
    Implements IAmReportButton
    ''' <summary>
    ''' Chooses how FinishWork delivers the result: True sends the file for download, False
    ''' publishes an ImprimeRelatorio message. Print(send) overwrites it on every call.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Dim mPressisence As InovarServices.NewModelPersistence
    Dim modelo As CRViewModelDataWareHousing
    ''' <summary>
    ''' Collects one exported stream per class during DoWork. FinishWork later merges or zips these
    ''' streams and passes them to Clean.
    ''' </summary>
    Dim _lpdf As New List(Of Stream)
    ''' <summary>
    ''' The format and file extension are copied from the pre-print dialog in Print(PrePrintDTO),
    ''' before DoWork starts. Both the worker and FinishWork read them.
    ''' </summary>
    Dim _tipo As InovarMais.Core.Shared.DownloadContentType
    Dim _extensao As String
    Dim PBar As TaskBar.ProgrBar
    ''' <summary>
    ''' An empty string means the last run succeeded. The worker stores the full exception text
    ''' here, and FinishWork shows it.
    ''' </summary>
    Dim _erros As String = ""


    Public Sub New()
        ' The button label comes from the certification helper using the "EB135a" code. Clicking
        ' the button runs the parameterless Print.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB135a")
        ButtonToolTip = "Relatório de final de período."
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The same helper is applied to ButtonText, and the result is used as the delivered
            ' file name and in the report footer.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Records the delivery mode, then starts the normal interactive flow.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return GetNiveisEnsino()
        End Get
    End Property

    Private Function GetNiveisEnsino() As NivelEnsino()
        Return {NivelEnsino.PrimeiroCiclo, NivelEnsino.SegundoCiclo, NivelEnsino.TerceiroCiclo, NivelEnsino.Secundario, NivelEnsino.CET}
    End Function

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Sets every ReportDataNeeded value to False and then sets only TurmasAno to True, so
            ' the caller gathers just the class/year selection.
            Dim d As Dictionary(Of ReportDataNeeded, Boolean) = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                d(item) = False
            Next
            d(ReportDataNeeded.TurmasAno) = True
            Return d
        End Get
    End Property

    Private Sub Print()
        ' Checks the NIF twice, once on the application object and once on the session's
        ' application. If either is empty or not numeric, the report stops with a warning.
        If Not IsNumeric(ApplicationHelper.GetFromApplication.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o NIF da escola definido.")
            Exit Sub
        End If
        Dim s As SessionHelper = SessionHelper.GetFromSession
        If Not IsNumeric(New ApplicationSession(MyBase.SessionId).App.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o NIF da escola definido.")
            Exit Sub
        End If
        If s.Report.ListaTurmasRelatorioFinalDePeriodoTurma.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' Resolves the level from the selected school year. Professional years 10–12 pass the
        ' Profissional app item to the semester options; every other year passes Alunos.
        Dim level As DW.LevelEnum = DW.LevelEnum.GetLevelByID(s.Report.IDAnoEscolarRelatorioTurmas)
        Dim idsPrimeiroCicloEB135 As Integer() = {DW.LevelEnum.Y1.ID, DW.LevelEnum.Y2.ID, DW.LevelEnum.Y3.ID, DW.LevelEnum.Y4.ID}
        Dim idsSecundarioEB135 As Integer() = {DW.LevelEnum.Y10Pro.ID, DW.LevelEnum.Y11Pro.ID, DW.LevelEnum.Y12Pro.ID}

        Dim ap As InovarMais.Core.Shared.AppItem = If(idsSecundarioEB135.Contains(level.ID), InovarMais.Core.Shared.AppItem.Profissional, InovarMais.Core.Shared.AppItem.Alunos)
        ' PDF_DOC is always the first option. The second is Momentos (with False and the app item)
        ' when the school uses semesters for the current year, and Periodo otherwise.
        Dim l As List(Of Tuple(Of PrePrint.Opcao, Object())) = {Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {})}.ToList
        If Vars.SingularCases.EscolaUsaSemestres(s.AnoLectivo.Inteiro) Then
            l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Momentos, {False, ap}))
        Else
            l.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodo, New Object() {}))
        End If

        ' The hidden child button is added to this control's Controls before its Print is given to
        ' the dialog. Years that are neither 1–4 nor professional 10–12 use this class's own
        ' Print(PrePrintDTO).
        If idsPrimeiroCicloEB135.Contains(level.ID) Then
            Dim b As New EB135priWH
            b.Visible = False
            Me.Controls.Add(b)
            PrePrint.Open(AddressOf b.Print, l.ToArray)
        ElseIf idsSecundarioEB135.Contains(level.ID) Then
            Dim b As New P135aWH("Gestão")
            b.Visible = False
            Me.Controls.Add(b)
            PrePrint.Open(AddressOf b.Print, l.ToArray)
        Else
            PrePrint.Open(AddressOf Print, l.ToArray)
        End If
    End Sub

    Private Sub Print(data As PrePrintDTO)
        ' These values are stored before the class check so the later delivery step knows the
        ' chosen format.
        _extensao = data.Extensao
        _tipo = data.Formato
        Dim s As SessionHelper = SessionHelper.GetFromSession
        ' The class selection is checked again when the dialog is confirmed. An empty list stops
        ' the flow before any background work starts.
        If s.Report.ListaTurmasRelatorioFinalDePeriodoTurma.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' Turns the chosen period or semester moment into the single period key used by the model.
        Dim periodookey = CRViewModelDataWareHousingBase.GetPeriodoEnum(data.Periodo, data.Momento)
        Dim param As New CrViewModelDTOTurmas With {
            .IDAnoEscolarRelatorioTurmas = s.Report.IDAnoEscolarRelatorioTurmas,
            .Periodo = periodookey,
            .LTurmas = s.Report.ListaTurmasRelatorioFinalDePeriodoTurma,
            .PrePrintConfis = data
            }

        DoWork(param)
    End Sub

    ''' <summary>
    ''' Returns Nothing when no periods are given or no classes are found. The first class's FK_Ano
    ''' sets the school year for all classes. Streams are produced class by class, and each class
    ''' gets one stream per period: 2 classes × 3 periods give 6 streams, ordered class1 P1–P3, then
    ''' class2 P1–P3.
    ''' </summary>
    Public Shared Function GetReport(idsTurmas As List(Of Integer), periodos As List(Of PeriodoEB135), formato As InovarMais.Core.Shared.DownloadContentType, dtoReport As DTOReport) As Byte()
        If periodos Is Nothing OrElse Not periodos.Any Then Return Nothing
        Dim turmas As List(Of DALDTOs.DTOTurmas) = New InovarServices.EnsinoBasico.TurmaService().DaListaTurmas(idsTurmas, dtoReport.MySession.AnoLectivo.Inteiro, False)
        If Not turmas.Any Then Return Nothing
        Dim AnoEscolarID As Integer = turmas.First.FK_Ano
        Dim _lpdf As New List(Of Stream)
        ' The model starts with merit 0 and moral False. FazReport replaces both for each class
        ' from its saved configuration.
        Dim modelo As CRViewModelDataWareHousing = New CRViewModelDataWareHousing(DW.TipoEnsino.EnsinoBasico, DW.LevelEnum.GetLevelByID(AnoEscolarID),
                                                                                  dtoReport.MySession.AnoLectivo.Inteiro, periodos.First,
                                                                                  dtoReport.MyApp.Escola.Acores, dtoReport.MyApp.Escola.NIF, 0, False)


        ' PdfDoc maps to Crystal PDF export, and every other format maps to Word export.
        Dim tipo = If(formato = InovarMais.Core.Shared.DownloadContentType.PdfDoc, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, CrystalDecisions.Shared.ExportFormatType.WordForWindows)
        ' A fresh instance gives access to the instance method FazReport and to the footer name.
        Dim r As New EB135aWH()
        Try
        For Each itemturma In turmas
            For Each per In periodos
                ' The same model is reused for every period, so calls must stay sequential.
                modelo.ChangePeriodo(per)
                _lpdf.Add(r.FazReport(dtoReport, modelo, itemturma.PK_Turma, AnoEscolarID, itemturma.NomeEscola, tipo))
            Next
        Next
        If Not _lpdf.Any Then Return Nothing
        Return If(formato = InovarMais.Core.Shared.DownloadContentType.PdfDoc, Utils.JuntarVariosPDFsNumSo(Nothing, _lpdf, False), Zip.CompressStreamsToByteArray(_lpdf, ".doc"))
        Finally
            For Each st In _lpdf
                st?.Dispose()
            Next
        End Try
    End Function

#Region "Threading"
    Private Sub DoWork(d As CrViewModelDTOTurmas)
        ' A new GUID makes each run's bar identifier unique. When the bar reports Terminou,
        ' FinishWork runs.
        PBar = New TaskBar.ProgrBar($"EB135aWH{Guid.NewGuid.ToString}", True, True)
        PBar.SetTitle(NomeExtensoRelatorio)
        PBar.SetMinMaxProgressBar(1, 100)
        AddHandler PBar.Terminou, Sub() FinishWork()
        AddHandler PBar.ProgressBarValueChanged, AddressOf ProgressBarValueChanged
        AddHandler PBar.DataReceived, AddressOf DataReceived
        ' Clears the previous run's error so it cannot block this run's delivery.
        _erros = ""
        Dim param As New DTOReport
        Try
            PBar.RunTask(Sub()
                             Try
                                 PBar.ReportProgress(10, Nothing, "A preparar o relatório...")
                                 PBar.ReportProgress(50, Nothing, "A recalcular dados estatísticos do universo escolar." & Environment.NewLine & "Operação demorada, por favor aguarde...")
                                 ' NotaMerito and Moral from the dialog only seed the model.
                                 ' FazReport overwrites them for each class from that class's
                                 ' configuration.
                                 Dim modelo As CRViewModelDataWareHousing = New CRViewModelDataWareHousing(DW.TipoEnsino.EnsinoBasico, DW.LevelEnum.GetLevelByID(d.IDAnoEscolarRelatorioTurmas),
                                                                                          d.MySession.AnoLectivo.Inteiro, d.Periodo, d.MyApp.Escola.Acores,
                                                                                          d.MyApp.Escola.NIF, d.PrePrintConfis.NotaMerito, d.PrePrintConfis.Moral)


                                 Dim tipo = If(Me._tipo = InovarMais.Core.Shared.DownloadContentType.PdfDoc, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, CrystalDecisions.Shared.ExportFormatType.WordForWindows)
                                 ' Progress starts at 59 and rises by truncate(40 / class count).
                                 ' For example, 3 classes give 13 per class, so the bar shows 59,
                                 ' 72, 85 and then 100. The ternary avoids dividing by zero.
                                 Dim perc As Integer = 59
                                 Dim incremento As Double = Math.Truncate(40 / If(d.LTurmas.Count > 0, d.LTurmas.Count, 1))
                                 For Each turma In d.LTurmas
                                     PBar.ReportProgress(perc, Nothing, "A gerar o relatório: " & turma.NomeTurmaComNomeAnoEscolar)
                                     _lpdf.Add(FazReport(param, modelo, turma.PK_Turma, d.IDAnoEscolarRelatorioTurmas, turma.NomeEscola, tipo))
                                     perc += incremento
                                 Next
                                 PBar.ReportProgress(100, Nothing, "Finalizado")
                             Catch ex As Exception
                                 _erros = ex.ToString
                                 PBar.ReportProgress(100, Nothing, "Finalizado")
                             End Try
                         End Sub)
        Catch ex As Exception
            ' Catches failures that happen while starting the task, as opposed to failures inside
            ' it.
            _erros = ex.ToString
            PBar.ReportProgress(100, Nothing, "Finalizado")
        End Try
    End Sub

    Private Sub FinishWork()
        ' The error message shows the full exception text below the retry prompt.
        If Not String.IsNullOrEmpty(_erros) Then
            MyMsg.Print("Não foi possível gerar o relatório." & Environment.NewLine &
                   "Por favor, tente novamente." & Environment.NewLine & Environment.NewLine & Environment.NewLine &
                   _erros, "Erro")
            Clean(_lpdf)
            Exit Sub
        End If
        ' No streams means nothing to deliver, so the user gets a warning and no file.
        If _lpdf.Count() = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        ' PDFs are merged into one document, with this control as owner. Word exports are zipped
        ' with a .doc extension for each entry.
        Dim pdf As Byte() = If(_tipo = InovarMais.Core.Shared.DownloadContentType.PdfDoc, Utils.JuntarVariosPDFsNumSo(Me, _lpdf, False), Zip.CompressStreamsToByteArray(_lpdf, ".doc"))
        If _send Then
            SendFile(pdf, NomeReduzidoRelatorio & _extensao, _tipo)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, pdf, NomeReduzidoRelatorio, _extensao, _tipo))
        End If
        ' The streams are cleaned up after delivery. The error path cleans them before returning,
        ' and the empty path returns before this line.
        Clean(_lpdf)
    End Sub
    ''' <summary>
    ''' Does nothing; DoWork subscribes this handler only so the event has a target.
    ''' </summary>
    Private Sub ProgressBarValueChanged(sender As Object, e As TaskBar.MProgressValueEventArgs)
    End Sub
    ''' <summary>
    ''' Does nothing; DoWork subscribes this handler only so the event has a target.
    ''' </summary>
    Private Sub DataReceived(sender As Object, e As TaskBar.MDataReceivedEventArgs)
    End Sub
#End Region

#Region "Report"

    ''' <summary>
    ''' Fills every subreport for one class and exports the result to a stream the caller owns. The
    ''' Using block disposes the report after export. The passed model is changed along the way
    ''' (merit, moral and DL54 statistics), so one model must not serve two classes at once.
    ''' </summary>
    Private Function FazReport(param As DTOReport, crv As CRViewModelDataWareHousing,
                               idTurma As Integer, idAnoEscolar As Integer, nomeEscola As String, tipo As CrystalDecisions.Shared.ExportFormatType) As Stream
        Dim nivel As Integer = InovarServices.InstrumentosDeAvaliacao.GetIDNivelEnsinoTurma(idTurma, InovarMais.Core.Shared.AppItem.Alunos)
        Dim conf As InovarDal.DataStructRegular.ConfigTurmaEstatistica = CType(New DadosExtraTurmaService(), IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaEstatistica)(idTurma)
        ' Sets the default merit threshold: 4 normally, or 16.5 for levels graded 0–20. This
        ' default applies only when the class configuration has not been saved. For example, an
        ' unsaved class at a 0–20 level gets a MediaMerito of 16.5.
        Dim divisor As Double = 4

        ' Flattens NiveisMisicorrespondentes across all 0–20 levels and checks whether the class's
        ' level id is among them.
        If ModelosDeInstrumentosDeAvaliacao.NivelDeEnsino.NiveisQueUsamNotasZeroVinte.SelectMany(Function(x) x.NiveisMisicorrespondentes).Contains(nivel) Then
            divisor = 16.5
        End If

        If Not conf.Gravado Then
            conf.MediaMerito = divisor
        End If
        crv.SetNotaMerito(conf.MediaMerito)
        crv.SetVisibilidadeMoral(conf.ContaMoral)

        Dim level As DW.LevelEnum = DW.LevelEnum.GetLevelByID(idAnoEscolar)
        Dim periodo = crv.GetNomePeriodo
        ' The DL54 statistics are initialised before any filler runs. The DL54 chart filled at the
        ' end reads them.
        crv.InitEstatDL54(idTurma, InovarMais.Core.Shared.AppItem.Alunos)
        Dim helper As New AlineasHelper
        Using crRpt As EB135_RelatorioFinalPeriodo = New EB135_RelatorioFinalPeriodo

            Dim nomeTurma As String = crv.GetNomeTurma(idTurma, DW.TipoEnsino.EnsinoBasico)
            crv.FillInfoReport(crRpt, nomeTurma, periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            crRpt.Subreports("EB135_SubA").Database.Tables(0).SetDataSource(crv.GetDAD1(idTurma))
            crv.FillNotas(crRpt, crv.GetListaDeNotas.ToArray)

            crv.FillPercents(crRpt, crv.GetDAD2(idTurma))
            crv.FillChartNotas(crRpt, crv.GetGraficoIntervaloNotas(idTurma))

            crv.FillInfoSubReport(crRpt, "EB135_SubB", nomeTurma, periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            ' GetDAA may return one or two tables. The first always feeds SubC. A second feeds
            ' SubC2 and switches on the formula that shows the second table.
            Dim DAAS = crv.GetDAA(idTurma)
            crRpt.Subreports("EB135_SubC").Database.Tables(0).SetDataSource(DAAS.First)
            If DAAS.Count > 1 Then
                crRpt.Subreports("EB135_SubC2").Database.Tables(0).SetDataSource(DAAS.Last)
                crRpt.SetFormula("Mostra2TableaQuadro4", True)
            End If
            crv.FillInfoSubReport(crRpt, "EB135_SubC", nomeTurma, periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            crRpt.Subreports("EB135_SubC").SetFormula("AlunosGenero", crv.GetTotalAlunosComNotasPorSexoString(idTurma))
            ' The totals follow the same one-or-two split. Overall totals are filled only from the
            ' first table.
            Dim DAATOTAIS = crv.GetDAATotais(idTurma, level)
            crv.FillTabelaMedias(DAATOTAIS.First, crRpt, "EB135_SubC")
            If DAATOTAIS.Count > 1 Then
                crv.FillTabelaMedias(DAATOTAIS.Last, crRpt, "EB135_SubC2")
            End If
            crv.PreencheTotais(DAATOTAIS.First, crRpt, crv.GetTotalAlunosTurmaComNotas(idTurma), crv.GetTotalAlunosAnoComNotas)
            ' Splits the discipline names between SubC and SubC2, which hold 17 names each.
            FillNomeDisciplina(crv.GetListaDeSiglasDisciplinas(idTurma), crv.GetNumeroMaximoDeDisciplinasNew, crRpt, "EB135_SubC", "EB135_SubC2")
            crRpt.Subreports("EB135_SubF").Database.Tables(0).SetDataSource(crv.GetDetailsDAA(idTurma, helper))
            crv.FillInfoSubReport(crRpt, "EB135_SubF", nomeTurma, periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            crRpt.Subreports("EB135_SubE").Database.Tables(0).SetDataSource(crv.GetDAD4(idTurma))
            crRpt.Subreports("EB135_Sub_c2").Database.Tables(0).SetDataSource(crv.GetQuadro6(idTurma, level))
            crv.FillInfoSubReport(crRpt, "EB135_Sub_c2", nomeTurma, periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            crRpt.Subreports("EB135_Sub_c3").Database.Tables(0).SetDataSource(crv.GetQuadro6_2(idTurma, level))

            crRpt.Subreports("EB135_Sub_c4").Database.Tables(0).SetDataSource(crv.GetQuadro6_2_3(idTurma, level))

            crRpt.Subreports("EB135_SubD").Database.Tables(0).SetDataSource(crv.GetQuadro6_3(idTurma, level))
            crRpt.Subreports("EB135_SubD2").Database.Tables(0).SetDataSource(crv.GetQuadro6_3_2(idTurma, level))

            Dim lcatAVaaliacao = crv.GetCategoriasAvaliacao()
            Dim sucesso As String = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.Sucesso, lcatAVaaliacao, " - ")
            Dim insucesso As String = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.Insucesso, lcatAVaaliacao, " - ")
            crv.FillGamasSucessoInsucesso(crRpt, insucesso, sucesso)

            'TABELA A
            crRpt.Subreports("EB135_Sub_a").Database.Tables(0).SetDataSource(crv.GetDAD3(idTurma))
            'TABELA C
            crRpt.Subreports("EB135_Sub_c").Database.Tables(0).SetDataSource(crv.GetGtatistcsDAA(idTurma, level))

            ' The header and footer subreports are looked up by their .rpt file names.
            param.FillHeader(crRpt.Subreports("EB_Cabecalho_Oficial_1.rpt"))

            param.FillFooter(crRpt.Subreports("Sub_EB_rodape_A4_vertical_3.rpt"), Me.NomeReduzidoRelatorio)
            ' The class director line is left blank. The president line shows the school's
            ' management body name.
            crRpt.DataDefinition.FormulaFields("DiretorTurma").Text = UiExtensions.ToCrystal("", True)
            crRpt.DataDefinition.FormulaFields("Presidente").Text = UiExtensions.ToCrystal(param.MyApp.Escola.NomeOrgaoGestao, True)
            crv.FillChartDL54(crRpt, crv.GetGraficoDL54())

            ' Exports before Close so the returned stream outlives the report object.
            Dim s As Stream = crRpt.ExportToStream(tipo)
            crRpt.Close()
            Return s
        End Using

    End Function
    ''' <summary>
    ''' Maps each grade 1–5 to a list holding only itself, for example 3 → [3].
    ''' </summary>
    Public Function GetCategoriasAvaliacaoBasico() As Dictionary(Of Integer, List(Of Integer))
        Dim l As Integer() = {1, 2, 3, 4, 5}
        Return l.ToDictionary(Function(k) k, Function(v) {v}.ToList)
    End Function
    ''' <summary>
    ''' Names 1–17 go to subReport1 as Disc1..Disc17. From name 18 on, they go to subReport2 and the
    ''' numbering restarts at Disc1. Afterwards, only the subreport that got the last name has its
    ''' slots cleared up to the maximum. For example, 20 names with a maximum of 17 fill SubC
    ''' Disc1–17 and SubC2 Disc1–3, then clear SubC2 Disc4–17.
    ''' </summary>
    Public Sub FillNomeDisciplina(disciplinas As List(Of String), numeroMaxinoDisciplinas As Integer, crRpt As EB135_RelatorioFinalPeriodo, subReport1 As String, subReport2 As String)
        Dim SubReportAtual As Boolean = True
        Dim disciplinasSubReportAtual As Integer = 0

        Dim disciplinasInvaliadasSubReport2 As Integer = 0
        For Each d In disciplinas
            disciplinasInvaliadasSubReport2 += 1
            disciplinasSubReportAtual += 1

            If disciplinasSubReportAtual > 17 Then

                SubReportAtual = False
                ' At the 18th name the slot counter resets, so names past the first 17 number from
                ' 1 in the second subreport.
                If disciplinasSubReportAtual = 18 Then disciplinasInvaliadasSubReport2 = 1
                crRpt.Subreports(subReport2).SetFormula("Disc" & disciplinasInvaliadasSubReport2, d)
            Else
                crRpt.Subreports(subReport1).SetFormula("Disc" & disciplinasInvaliadasSubReport2, d)
            End If
        Next

        Dim disciplinasARemover As Integer = numeroMaxinoDisciplinas - disciplinasInvaliadasSubReport2

        ' SubReportAtual stays True only when there are at most 17 names. In that case slots after
        ' the last name in subReport1 are blanked; with 10 names, Disc11 up to the maximum are
        ' cleared.
        If SubReportAtual Then

            For index = disciplinasInvaliadasSubReport2 + 1 To numeroMaxinoDisciplinas
                crRpt.Subreports(subReport1).SetFormula("Disc" & index, "")
            Next
        Else
            For a = disciplinasInvaliadasSubReport2 + 1 To numeroMaxinoDisciplinas
                crRpt.Subreports(subReport2).SetFormula("Disc" & a, "")
            Next
        End If
    End Sub

#End Region
End Class
