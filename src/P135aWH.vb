' Builds an end-of-period statistical report for each class selected in the session, at the
' professional secondary level, and delivers all of them as one file. The parameterless Print
' checks the school tax number and the class selection, then opens a pre-print options dialog.
' That dialog's callback, Print(PrePrintDTO), packs the choices into a DTO for DoWork. DoWork runs
' on a progress-bar task, builds one data-warehouse view model and calls FazReport once per class,
' collecting each exported stream in _lpdf. When the task ends, FinishWork shows any captured
' error, or merges the streams (PDF) or zips them (Word), then downloads or publishes the result.
Imports ICSharpCode.SharpZipLib.Zip
Imports Relatorios.Profissional
Imports InovarServices
Imports InovarDal
Imports InovarDal.DataStructRegular
Imports InovarMais.Core
Imports InovarMais.Core.Dto
Imports InovarMais.Core.Reporting.CrystalReports
Imports InovarMais.Core.Shared
Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico
Imports InovarServices.CrystalReportsExtensions

Public Class P135aWH
    Inherits ButtonReport_Profissional
    Implements IAmReportButton

    ''' <summary>
    ''' Chooses how FinishWork delivers the file: True downloads it to the user, False publishes it
    ''' on the bus. It keeps its last value until Print(Boolean) sets it again.
    ''' </summary>
    Private _send As Boolean = True
    Dim _pdf As Byte()
    Private mPressisence As InovarServices.NewModelPersistence
    Dim modelo As CRViewModelDataWareHousing
    ''' <summary>
    ''' Holds one exported stream per class. The background task fills it and FinishWork consumes
    ''' it. Because it is a field kept between runs, FinishWork clears it after an error and after
    ''' delivery so the next run starts empty.
    ''' </summary>
    Dim _lpdf As New List(Of System.IO.Stream)
    ''' <summary>
    ''' Set from the pre-print dialog. It drives both the Crystal export format and the choice
    ''' between merging PDFs and zipping documents.
    ''' </summary>
    Dim _tipo As DownloadContentType
    Dim _extensao As String
    Dim PBar As TaskBar.ProgrBar
    ''' <summary>
    ''' Holds the full exception text from the background task. Any non-empty value makes FinishWork
    ''' report failure instead of delivering a file.
    ''' </summary>
    Dim _erros As String = ""


    Public Sub New(nomeMenu As String)
        MyBase.New()
        Me.NomeOriginalBotao = "EB135a"
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, "EB135a")
        Me.ButtonToolTip = "Relatório de final de período"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Also serves as the downloaded file's base name and as the text passed to the report
            ' footer.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag is stored before the interactive flow starts, because FinishWork reads it only
        ' once the asynchronous task has ended.
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Profissional_Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first given a False key, so callers can index any
            ' value safely. Only the per-year class list is then requested.
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value In [Enum].GetValues(GetType(ReportDataNeeded))
                data(value) = False
            Next
            data(ReportDataNeeded.TurmasAno) = True
            Return data
        End Get
    End Property

    ''' <summary>
    ''' Both the application-level and the session-level school NIF must be numeric, and at least
    ''' one class must be selected. Otherwise a warning is shown and nothing opens. The dialog
    ''' always offers the PDF/DOC choice, plus either moments (semester schools for the current
    ''' year) or periods.
    ''' </summary>
    Private Sub Print()

        If Not IsNumeric(ApplicationHelper.GetFromApplication.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o NIF da escola definido.")
            Exit Sub
        End If

        Dim s = SessionHelper.GetFromSession
        If Not IsNumeric(New ApplicationSession(SessionId).App.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o NIF da escola definido.")
            Exit Sub
        End If

        If s.Report.ListaTurmasRelatorioFinalDePeriodoTurma.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Dim Options As List(Of Tuple(Of PrePrint.Opcao, Object())) = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {})}.ToList

        If Vars.SingularCases.EscolaUsaSemestres(s.AnoLectivo.Inteiro) Then
            Options.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Momentos, New Object() {}))
        Else
            Options.Add(Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Periodo, New Object() {}))
        End If
        PrePrint.Open(AddressOf Print, Options.ToArray)
    End Sub

    ''' <summary>
    ''' Receives the confirmed dialog choices. The class selection is checked again here at callback
    ''' time before any work starts.
    ''' </summary>
    Friend Sub Print(data As PrePrintDTO)
        _extensao = data.Extensao
        _tipo = data.Formato

        Dim s = SessionHelper.GetFromSession

        If s.Report.ListaTurmasRelatorioFinalDePeriodoTurma.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' The period enum comes from either the chosen period or the chosen moment, whichever the
        ' dialog offered.
        Dim periodo As PeriodoEB135 = CRViewModelDataWareHousingBase.GetPeriodoEnum(data.Periodo, data.Momento)

        Dim DTO As New CrViewModelDTOTurmas() With {.IDAnoEscolarRelatorioTurmas = s.Report.IDAnoEscolarRelatorioTurmas, .Periodo = periodo, .LTurmas = s.Report.ListaTurmasRelatorioFinalDePeriodoTurma, .PrePrintConfis = data}
        DoWork(DTO)
    End Sub

    Private Sub DoWork(d As CrViewModelDTOTurmas)

        ' A new GUID in the task name makes each run's progress bar distinct.
        PBar = New TaskBar.ProgrBar("EB135aWH" & Guid.NewGuid.ToString, True, True)


        PBar.SetTitle(NomeExtensoRelatorio)

        PBar.SetMinMaxProgressBar(1, 100)
        ' Only Terminou does real work: FinishWork delivers the result. The other two handlers are
        ' empty.
        AddHandler PBar.Terminou, AddressOf FinishWork
        AddHandler PBar.ProgressBarValueChanged, AddressOf ProgressBarValueChanged
        AddHandler PBar.DataReceived, AddressOf DataReceived

        ' Cleared before each run so an error from an earlier run cannot block this one.
        _erros = ""

        ' Shared by every FazReport call. It supplies the session, application data, header and
        ' footer.
        Dim mydata As New DTOReport

        Try
            PBar.RunTask(
                Sub()
                    ' The inner Try catches failures inside the task and the outer one catches
                    ' failures starting it. Both store the text in _erros and push progress to 100
                    ' so the bar finishes and FinishWork can report.
                    Try
                        PBar.ReportProgress(10, Nothing, "A preparar o relatório...")

                        ' Recalcular Estatisticas da Turma/ Anoescolar (para garantir as percentagens do quadro 3)
                        PBar.ReportProgress(50, Nothing, "A recalcular dados estatísticos do universo escolar." & Environment.NewLine & "Operação demorada, por favor aguarde...")

                        Dim temMXPortaria235 As Boolean = d.MyApp.Config_profissional.ConfigTipoMXPortaria235 = InovarProfissionalDAL.DAL.UtilService.TipoConfigMXPortaria235.IncluiMXPortaria235
                        Dim Level As Boolean = d.MyApp.Config_profissional.FaltasRecupParaLimiteFaltas
                        ' One view model serves every class. FazReport overwrites its merit grade
                        ' and moral visibility per class from that class's own configuration.
                        Dim newDW = New CRViewModelDataWareHousingProfissional(DW.TipoEnsino.ProfissionalSecundario, DW.LevelEnum.GetLevelByID(d.IDAnoEscolarRelatorioTurmas), d.MySession.AnoLectivo.Inteiro, d.Periodo, d.MyApp.Escola.Acores, d.MyApp.Escola.NIF, d.PrePrintConfis.NotaMerito, d.PrePrintConfis.Moral, d.MyApp.Config_profissional.SumariosPorHoraInicioFim, temMXPortaria235, Level)

                        Dim tipo As CrystalDecisions.Shared.ExportFormatType

                        ' Only the PDF format maps to PDF export. Any other format exports as
                        ' Word.
                        If _tipo = DownloadContentType.PDF Then tipo = CrystalDecisions.Shared.ExportFormatType.PortableDocFormat Else tipo = CrystalDecisions.Shared.ExportFormatType.WordForWindows

                        ' Progress starts at 59 and advances by Truncate(40 / classes), with zero
                        ' classes treated as one. Example: 3 classes give a step of 13, so each
                        ' class is announced at 59, 72 and 85, then 100 at the end.
                        Dim pProgress As Integer = 59
                        Dim pSteep As Double = Math.Truncate(40 / If(d.LTurmas.Count > 0, d.LTurmas.Count, 1))
                        For Each sTurmas In d.LTurmas
                            PBar.ReportProgress(pProgress, Nothing, "A gerar o relatório: " & sTurmas.NomeTurmaComNomeAnoEscolar)
                            ' Streams are added in the order of the selected class list, which
                            ' becomes their order in the merged file.
                            _lpdf.Add(FazReport(mydata, newDW, sTurmas.PK_Turma, d.IDAnoEscolarRelatorioTurmas, sTurmas.NomeEscola, tipo))
                            pProgress = pProgress + pSteep
                        Next

                        PBar.ReportProgress(100, Nothing, "Finalizado")
                    Catch ex As Exception
                        _erros = ex.ToString
                        PBar.ReportProgress(100, Nothing, "Finalizado")
                    End Try
                End Sub)

        Catch ex As Exception
            _erros = ex.ToString


            PBar.ReportProgress(100, Nothing, "Finalizado")
        End Try

    End Sub

    Private Sub ProgressBarValueChanged(sender As Object, e As TaskBar.MProgressValueEventArgs)

    End Sub

    Private Sub DataReceived(sender As Object, e As TaskBar.MDataReceivedEventArgs)

    End Sub

    ''' <summary>
    ''' Runs when the task ends. A recorded error wins and discards collected streams. An empty list
    ''' only warns.
    ''' </summary>
    Private Sub FinishWork()

        If (Not String.IsNullOrEmpty(_erros)) Then

            MyMsg.Print("Não foi possível gerar o relatório." & Environment.NewLine & "Por favor, tente novamente." & Environment.NewLine & Environment.NewLine & Environment.NewLine & _erros, "Erro")
            _lpdf.Clear()
            Return

        End If

        If _lpdf.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Return
        End If

        ' PDF streams are merged into a single document. Word streams are packed with a ".doc"
        ' extension into one compressed byte array.
        Dim myByte As Byte() = If(_tipo = DownloadContentType.PDF, Utils.JuntarVariosPDFsNumSo(Me, _lpdf, False), Zip.CompressStreamsToByteArray(_lpdf, ".doc"))
        ' A direct download uses the short report name plus the chosen extension. Otherwise the
        ' bytes go out as a print message tagged with this session's id.
        If _send Then
            SendFile(myByte, NomeReduzidoRelatorio & _extensao, _tipo)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, myByte, Me.NomeReduzidoRelatorio, _extensao, _tipo))
        End If
        _lpdf.Clear

    End Sub

    ''' <summary>
    ''' Configures the shared view model for one class, fills the main report and all its
    ''' subreports, and returns the exported stream. The report document is disposed when the Using
    ''' block ends.
    ''' </summary>
    Private Function FazReport(param As DTOReport, crv As CRViewModelDataWareHousingProfissional, idTurma As Integer, idAnoEscolar As Integer, nomeEscola As String,
                               tipo As CrystalDecisions.Shared.ExportFormatType) As System.IO.Stream

        InovarServices.InstrumentosDeAvaliacao.GetIDNivelEnsinoTurma(idTurma, AppItem.Alunos)
        Dim configTurma As DataStructRegular.ConfigTurmaEstatistica
        Dim DLS As IDadosExtraTurmaService = New DadosExtraTurmaProfissionalService
        configTurma = DLS.Get(Of DataStructRegular.ConfigTurmaEstatistica)(idTurma)
        ' The default merit grade of 16.5 applies unless the class configuration has a positive
        ' MediaMerito. Example: 0 keeps 16.5, while 15 replaces it.
        Dim notaMerito As Double = 16.5
        If configTurma.MediaMerito > 0 Then
            notaMerito = configTurma.MediaMerito
        End If
        crv.SetNotaMerito(notaMerito)
        crv.SetVisibilidadeMoral(configTurma.ContaMoral)

        Dim LevelEnum = DW.LevelEnum.GetLevelByID(idAnoEscolar)
        Dim Periodo As String = crv.GetNomePeriodo()
        crv.InitEstatDL54(idTurma, AppItem.Alunos)
        Dim pH As New InovarServices.AlineasHelper
        Using report As New P135_RelatorioFinalPeriodo
            Dim nomeTurma = crv.GetNomeTurma(idTurma, DW.TipoEnsino.ProfissionalSecundario)


            crv.FillInfoReport(report, nomeTurma, Periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)
            report.Subreports("EB135_SubA").Database.Tables(0).SetDataSource(crv.GetDAD1(idTurma))


            crv.FillNotas(report, crv.GetListaDeNotas.ToArray)

            crv.FillPercents(report, crv.GetDAD2(idTurma))

            crv.FillChartNotas(report, crv.GetGraficoIntervaloNotasModulos(idTurma))

            ' Quadro 2
            ' SUBREPORT B
            crv.FillInfoSubReport(report, "EB135_SubB", nomeTurma, Periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)


            ' Holds up to three per-subject tables with matching totals, plus class/year totals
            ' used further down.
            Dim d As CRViewModelDataWareHousingProfissional.DistribuicaoAvaliacoesAlunosResult = crv.GetDistribuicaoAvaliacoesAlunos(idTurma)

            ' DadosDisciplinas needs at least one entry, since First throws on an empty sequence.
            report.Subreports("EB135_SubC").Database.Tables(0).SetDataSource(d.DadosDisciplinas.First)
            crv.FillTabelaMedias(d.TotaisDisciplinas.First, report, "EB135_SubC")

            'multidisciplinas
            If d.DadosDisciplinas.Count > 1 Then
                ' The second and third tables go to SubC2 and SubC3 and switch on their show
                ' formulas. The third slot takes Last, so with four tables SubC3 shows the fourth.
                ' Totals are filled only when a matching totals entry exists.
                report.Subreports("EB135_SubC2").Database.Tables(0).SetDataSource(d.DadosDisciplinas(1))
                report.SetFormula("Mostra2TableaQuadro4", True)
                If d.TotaisDisciplinas.Count > 1 Then
                    crv.FillTabelaMedias(d.TotaisDisciplinas(1), report, "EB135_SubC2")
                End If

                If d.DadosDisciplinas.Count > 2 Then
                    report.Subreports("EB135_SubC3").Database.Tables(0).SetDataSource(d.DadosDisciplinas.Last())
                    report.SetFormula("Mostra3TableaQuadro4", True)
                    If d.TotaisDisciplinas.Count > 2 Then
                        crv.FillTabelaMedias(d.TotaisDisciplinas.Last, report, "EB135_SubC3")
                    End If
                End If

            End If


            crv.FillInfoSubReport(report, "EB135_SubC", nomeTurma, Periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)

            report.Subreports("EB135_SubC").SetFormula("AlunosGenero", crv.GetTotalAlunosComNotasPorSexoString(idTurma))
            crv.PreencheMediasTotais(d.TotaisTurmaAno, report)


            ' Spreads subject abbreviations over SubC, SubC2 and SubC3, matching the tables filled
            ' above.
            FillNomeDisciplina(crv.GetDisciplinasModulosSiglas(idTurma), crv.GetNumeroMaximoDeDisciplinasNew, report, "EB135_SubC", "EB135_SubC2", "EB135_SubC3")

            report.Subreports("EB135_SubF").Database.Tables(0).SetDataSource(crv.GetDetailsDAA(idTurma, pH))

            crv.FillInfoSubReport(report, "EB135_SubF", nomeTurma, Periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)

            report.Subreports("EB135_SubE").Database.Tables(0).SetDataSource(crv.GetDAD4(idTurma))

            report.Subreports("EB135_Sub_c2").Database.Tables(0).SetDataSource(crv.getquadro6(idTurma, LevelEnum))
            crv.FillInfoSubReport(report, "EB135_Sub_c2", nomeTurma, Periodo, crv.GetAno, nomeEscola, param.MySession.AnoLectivo.Texto)


            report.Subreports("EB135_Sub_c3").Database.Tables(0).SetDataSource(crv.GetQuadro6_2(idTurma, LevelEnum))

            report.Subreports("EB135_Sub_c4").Database.Tables(0).SetDataSource(crv.GetQuadro6_2_3(idTurma, LevelEnum))


            report.Subreports("EB135_SubD").Database.Tables(0).SetDataSource(crv.GetQuadro6_3(idTurma, LevelEnum))
            report.Subreports("EB135_SubD2").Database.Tables(0).SetDataSource(crv.GetQuadro6_3_2(idTurma, LevelEnum))

            Dim categorias = crv.GetCategoriasAvaliacao()

            ' Only the success range gets " ou em atraso" appended. The failure range is passed as
            ' produced.
            Dim gamaSucesso = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.Sucesso, categorias, " - ")
            gamaSucesso += " ou em atraso"
            Dim gamaInsucesso = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.Insucesso, categorias, " - ")
            crv.FillGamasSucessoInsucesso(report, gamaInsucesso, gamaSucesso)

            report.Subreports("EB135_Sub_a").Database.Tables(0).SetDataSource(crv.GetDAD3(idTurma))

            report.Subreports("EB135_Sub_c").Database.Tables(0).SetDataSource(d.TotaisTurmaAnoAsDataTable)

            ' The header and footer subreports are looked up by their file names.
            param.FillHeader(report.Subreports("EB_Cabecalho_Oficial_1.rpt"))
            param.FillFooter(report.Subreports("Sub_EB_rodape_A4_vertical_3.rpt"), NomeReduzidoRelatorio)

            ' Assinaruras
            report.DataDefinition.FormulaFields("DiretorTurma").Text = "".ToCrystal(True)
            report.DataDefinition.FormulaFields("Presidente").Text = param.MyApp.Escola.NomeOrgaoGestao.ToCrystal(True)

            crv.FillChartDL54(report, crv.GetGraficoDL54)

            ' The export runs inside the Using block, while the document is still alive.
            Return report.ExportToStream(tipo)
        End Using

    End Function

    ''' <summary>
    ''' Maps each grade from 1 to 5 to a one-item list holding itself. For example, 3 maps to {3}.
    ''' </summary>
    Public Function GetCategoriasAvaliacaoBasico() As Dictionary(Of Integer, List(Of Integer))

        Return {1, 2, 3, 4, 5}.ToDictionary(Function(k) k, Function(v) {v}.ToList)
    End Function

    ''' <summary>
    ''' Writes abbreviations into formulas Disc1..DiscN of each subreport, filling N slots per
    ''' subreport and leaving slots past the list blank. Example: 10 subjects with N = 8 gives
    ''' Ceiling(10/8) = 2 passes. SubC gets subjects 1–8, and SubC2 gets subjects 9–10 in
    ''' Disc1–Disc2 with Disc3–Disc8 blank.
    ''' </summary>
    Public Sub FillNomeDisciplina(disciplinas As List(Of String), numeroMaxinoDisciplinas As Integer, crRpt As CrystalDecisions.CrystalReports.Engine.ReportDocument, subReport1 As String, subReport2 As String, subReport3 As String)

        Dim count = disciplinas.Count
        Dim limiteSubReports = Math.Ceiling(count / numeroMaxinoDisciplinas)
        Dim index = 0
        For itSubReport = 1 To limiteSubReports
            Dim subReport = subReport1
            If itSubReport = 2 Then
                subReport = subReport2
            End If
            If itSubReport = 3 Then
                subReport = subReport3
            End If

            For itDisc = 1 To numeroMaxinoDisciplinas
                Dim valor = ""
                If index < count Then
                    valor = disciplinas(index)
                End If

                crRpt.Subreports(subReport).SetFormula("Disc" & itDisc, valor)
                index += 1
            Next

        Next

    End Sub
End Class
