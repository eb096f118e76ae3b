' Produces the end-of-period report by discipline and school year from data-warehouse statistics,
' as one merged PDF or as zipped Word documents. A click runs the parameterless Print, which
' checks the school tax number and opens the PrePrint dialog. Its callback records format and
' extension, builds a MyData with the chosen disciplines and period, and hands it to an ASyncTask.
' The task runs Imprime, which stores the statistics model in the modelo field, then Finish, which
' reads that field, renders through FazReport and delivers the bytes. The fields _tipo, _extensao,
' modelo and _lpdf carry state between these steps, and each run overwrites them.
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.NivelEnsino
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared

Public Class EB135dWH
    Inherits ButtonReport
    Implements IAmReportButton

    ''' <summary>
    ''' When True, Finish sends the file straight to the user; when False, it publishes the bytes on
    ''' the bus. It starts True and keeps whatever Print(Boolean) last set, so later clicks reuse
    ''' that value.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()
    Private mPressisence As InovarServices.NewModelPersistence
    Private modelo As CRViewModelDataWareHousingDisciplinaAno
    Private _erro As String
    ''' <summary>
    ''' Streams exported by FazReport collect here until Finish merges or zips them.
    ''' </summary>
    Private _lpdf As New List(Of IO.Stream)
    Private _tipo As DownloadContentType
    Private _extensao As String

    Public Sub New()
        ' The label comes from the helper applied to this type's name and the code "EB135d".
        ' NomeReduzidoRelatorio later builds on it.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB135d")
        ButtonToolTip = "Relatório de final de período disciplina anos."
        ' Binds the click to the parameterless Print, so clicking starts at the tax-number checks
        ' and the options dialog.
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
            ' Passes ButtonText through the same helper. The result names the delivered file (with
            ' _extensao) and is printed in the footer.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Entry point for callers going through IAmReportButton. The flag has to be stored before
    ''' Print() because Finish reads it only after the dialog and the async task have finished.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {_1ciclo, _2ciclo, _3ciclo}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Maps every ReportDataNeeded value to False, so this report asks for no preselected
            ' data.
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(val) = False
            Next
            Return res
        End Get
    End Property

    Private Sub Print()
        ' IsNumeric rejects an empty or non-digit NIF, so the report stops with a warning before
        ' any dialog opens. Imprime later passes the NIF to the statistics model.
        If Not IsNumeric(ApplicationHelper.GetFromApplication().Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o nif da escola definido.")
            Exit Sub
        End If
        Dim m = SessionHelper.GetFromSession()
        ' Repeats the check through an ApplicationSession bound to this button's SessionId. Both
        ' checks must pass.
        If Not IsNumeric(New ApplicationSession(Me.SessionId).App.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o nif da escola definido.")
            Exit Sub
        End If

        ' Schools using semesters get the semester/class choice instead of periods. Either way,
        ' data.Periodo and data.Momento are later turned into a PeriodoEB135.
        Dim showSemester = Vars.SingularCases.EscolaUsaSemestres(m.AnoLectivo.Inteiro)
        Dim o As New List(Of PrePrint.Opcao)
        o.Add(If(showSemester, PrePrint.Opcao.SemestresTurmas, PrePrint.Opcao.Periodos))
        o.Add(PrePrint.Opcao.DisciplinasEB135D)
        o.Add(PrePrint.Opcao.PDF_DOC)

        ' PrePrint calls Print(PrePrintDTO) back with the user's choices.
        PrePrint.Open(AddressOf Print, o.ToArray)

    End Sub

    Private Sub Print(data As PrePrintDTO)
        ' Stored in fields because Finish, which runs later, needs both.
        _extensao = data.Extensao
        _tipo = data.Formato
        Dim m = SessionHelper.GetFromSession()
        Dim periodo As PeriodoEB135 = CRViewModelDataWareHousingBase.GetPeriodoEnum(data.Periodo, data.Momento)
        Dim mydata = New MyData With {
                                      .Disciplinas = data.DisciplinaEB135D,
                                      .Periodo = periodo
                                      }
        ' Imprime is the task's work and Finish its continuation. Both receive the same MyData,
        ' and Imprime reads the session and app it inherits from DTOReport.
        Dim t As New ASyncTask(300)
        t.Run(AddressOf Imprime, mydata, AddressOf Finish, mydata)
    End Sub

    Private Sub Finish(d As MyData)
        Dim s As New CurriculosServiceNovoLayout
        ' Any format other than PDF exports as Word; for example, a DOC choice gives
        ' WordForWindows.
        Dim type As CrystalDecisions.[Shared].ExportFormatType = If(_tipo = DownloadContentType.PDF, CrystalDecisions.[Shared].ExportFormatType.PortableDocFormat, CrystalDecisions.[Shared].ExportFormatType.WordForWindows)
        ' Depends on modelo having been set by Imprime earlier in the same task.
        _lpdf.Add(FazReport(modelo, "NomeEscola", type, d.Disciplinas))
        If _lpdf.Count = 0 Then MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir) : Exit Sub
        ' PDF streams are merged into a single document. Otherwise the streams are zipped using
        ' the ".doc" extension.
        Dim b = If(_tipo = DownloadContentType.PDF, Utils.JuntarVariosPDFsNumSo(Me, _lpdf, False), Zip.CompressStreamsToByteArray(_lpdf, ".doc"))
        ' With _send True the file is downloaded under the short name plus extension. Otherwise an
        ' ImprimeRelatorio message with session id, bytes, name, extension and type goes on the
        ' Bus.
        If _send Then
            SendFile(b, NomeReduzidoRelatorio & _extensao, _tipo)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(Me.SessionId, b, NomeReduzidoRelatorio, _extensao, _tipo))
        End If
        _lpdf.Clean

    End Sub

    Private Sub Imprime(d As MyData)
        ' Builds the evaluation model from the school year number, the period, the Acores flag and
        ' the NIF, and keeps it in a field for Finish.
        modelo = New CRViewModelDataWareHousingDisciplinaAno(DW.TipoEnsino.Avaliacao, d.MySession.AnoLectivo.Inteiro, d.Periodo, d.MyApp.Escola.Acores, d.MyApp.Escola.NIF)
    End Sub

    ''' <summary>
    ''' For each of four levels (first, second and third cycle, secondary), FazReport fills a grade
    ''' table, a two-row success/failure grid and a chart subreport. It then sets header, footer and
    ''' formulas and exports the report as a stream in the given format.
    ''' </summary>
    Private Function FazReport(ByVal crv As CRViewModelDataWareHousingDisciplinaAno, ByVal nomeEscola As String, tipo As CrystalDecisions.[Shared].ExportFormatType, ByVal disciplinas As List(Of String)) As IO.Stream
        Dim _dtoReport = New DTOReport
        Dim arrDisciplinaAnos As String() = disciplinas.ToArray
        ApplicationHelper.GetFromApplication()
        ' Initialised with AppItem.EB135d before any table is requested from crv.
        crv.InitEstatDL54ByAnoLetivo(AppItem.EB135d)
        Using _RC As New EB135_RelatorioFinalPeriodoDisciplinaAnos
            Dim templateExame As System.Data.DataTable = crv.GetSub(DW.NivelDeEnsino.PrimeiroCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubPriCiclo").Database.Tables(0).SetDataSource(templateExame)
            ' Column labels differ by level. The first cycle uses interval names, the second and
            ' third cycles use the first value of each range, and secondary uses "first - last";
            ' for example, a range from 10 to 13 gives "10 - 13".
            crv.FillNotas(_RC, "SubPriCiclo", crv.intervalosNotas1Ciclo.Select(Function(x) x.Nome).ToArray)
            FillPercentes(_RC, crv.GetSubTotais(DW.NivelDeEnsino.PrimeiroCiclo, arrDisciplinaAnos), "SubPriCiclo")

            Dim templateExameSeg As System.Data.DataTable = crv.GetSub(DW.NivelDeEnsino.SegundoCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubSegCiclo").Database.Tables(0).SetDataSource(templateExameSeg)
            crv.FillNotas(_RC, "SubSegCiclo", crv.intervalosNotasbasico.Select(Function(x) x.Gama.First).ToArray)
            FillPercentes(_RC, crv.GetSubTotais(DW.NivelDeEnsino.SegundoCiclo, arrDisciplinaAnos), "SubSegCiclo")

            Dim templateExameTer As System.Data.DataTable = crv.GetSub(DW.NivelDeEnsino.TerceiroCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubTerCiclo").Database.Tables(0).SetDataSource(templateExameTer)
            crv.FillNotas(_RC, "SubTerCiclo", crv.intervalosNotasbasico.Select(Function(x) x.Gama.First).ToArray)
            FillPercentes(_RC, crv.GetSubTotais(DW.NivelDeEnsino.TerceiroCiclo, arrDisciplinaAnos), "SubTerCiclo")

            Dim templateExameSec As System.Data.DataTable = crv.GetSub(DW.NivelDeEnsino.Secundario, arrDisciplinaAnos)
            _RC.Subreports("SubSec").Database.Tables(0).SetDataSource(templateExameSec)
            crv.FillNotas(_RC, "SubSec", crv.intervalosNotasSecundario.Select(Function(x) x.Gama.First & " - " & x.Gama.Last).ToArray)
            FillPercentes(_RC, crv.GetSubTotais(DW.NivelDeEnsino.Secundario, arrDisciplinaAnos), "SubSec")

            'Grelha de duas linha 
            Dim templateExameUmPri As System.Data.DataTable = crv.GetDAD3(DW.NivelDeEnsino.PrimeiroCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubSucInsucPri").Database.Tables(0).SetDataSource(templateExameUmPri)
            ' First-cycle success and failure labels are fixed text, unlike the secondary labels,
            ' which are built from the intervals.
            crv.FillGamasSucessoInsucesso(_RC, "SubSucInsucPri", "4-5/B-MB", "1-2/I")

            Dim templateExameUmSeg As System.Data.DataTable = crv.GetDAD3(DW.NivelDeEnsino.SegundoCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubSucInsucSeg").Database.Tables(0).SetDataSource(templateExameUmSeg)
            crv.FillGamasSucessoInsucesso(_RC, "SubSucInsucSeg", "4 - 5", "1 - 2")

            Dim templateExameUmTer As System.Data.DataTable = crv.GetDAD3(DW.NivelDeEnsino.TerceiroCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubSucInsucTer").Database.Tables(0).SetDataSource(templateExameUmTer)
            crv.FillGamasSucessoInsucesso(_RC, "SubSucInsucTer", "4 - 5", "1 - 2")

            Dim templateExameUmSec As System.Data.DataTable = crv.GetDAD3(DW.NivelDeEnsino.Secundario, arrDisciplinaAnos)
            _RC.Subreports("SubSucInsucSec").Database.Tables(0).SetDataSource(templateExameUmSec)
            ' Success runs from the start of interval 3 to the end of interval 4, and failure from
            ' the start of interval 0 to the end of interval 1, so at least five intervals must
            ' exist. If interval 3 starts at 14 and interval 4 ends at 20, the success label is
            ' "14 - 20".
            crv.FillGamasSucessoInsucesso(_RC, "SubSucInsucSec", crv.intervalosNotasSecundario(3).Gama.First & " - " & crv.intervalosNotasSecundario(4).Gama.Last, crv.intervalosNotasSecundario(0).Gama.First & " - " & crv.intervalosNotasSecundario(1).Gama.Last)


            ' GetChart returns a pair. Item2 becomes a table named "grafico" for the chart
            ' subreport, and Item1 feeds the matching EscondeGrafico formula.
            Dim logo = crv.GetChart(DW.NivelDeEnsino.PrimeiroCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubGraficoPri").Database.Tables(0).SetDataSource(crv.ChartToTable(logo.Item2, "grafico"))
            Dim logoSeg = crv.GetChart(DW.NivelDeEnsino.SegundoCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubGraficoSeg").Database.Tables(0).SetDataSource(crv.ChartToTable(logoSeg.Item2, "grafico"))
            Dim logoTer = crv.GetChart(DW.NivelDeEnsino.TerceiroCiclo, arrDisciplinaAnos)
            _RC.Subreports("SubGraficoTer").Database.Tables(0).SetDataSource(crv.ChartToTable(logoTer.Item2, "grafico"))
            Dim logoSec = crv.GetChart(DW.NivelDeEnsino.Secundario, arrDisciplinaAnos)
            _RC.Subreports("SubGraficoSec").Database.Tables(0).SetDataSource(crv.ChartToTable(logoSec.Item2, "grafico"))

            ' Header and footer subreports are addressed by their .rpt names, and the footer
            ' receives the report's short name.
            _dtoReport.FillHeader(_RC.Subreports("EB_Cabecalho_Oficial_1.rpt"))
            _dtoReport.FillFooter(_RC.Subreports("Sub_EB_rodape_A4_vertical_3.rpt"), NomeReduzidoRelatorio)

            ' For disciplines {"MAT","POR"} this yields " Disciplinas analisadas : MAT, POR"
            ' before the ToCrystal conversion.
            _RC.DataDefinition.FormulaFields("Legenda").Text = (" Disciplinas analisadas : " & String.Join(", ", disciplinas)).ToCrystal(True)
            _RC.DataDefinition.FormulaFields("DiretorTurma").Text = "".ToCrystal(True)
            _RC.SetFormula("Periodo", crv.GetNomePeriodo)
            _RC.SetFormula("AnoLectivo", crv.GetAnoLetivoString)
            _RC.SetFormula("EscondeGraficoPri", logo.Item1)
            _RC.SetFormula("EscondeGraficoSeg", logoSeg.Item1)
            _RC.SetFormula("EscondeGraficoTer", logoTer.Item1)
            _RC.SetFormula("EscondeGraficoSec", logoSec.Item1)
            ' Each grid is hidden when its table has no rows, so a level without data prints no
            ' empty box.
            _RC.SetFormula("EscondaQuadroDoisPri", templateExameUmPri.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroDoisSeg", templateExameUmSeg.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroDoisTer", templateExameUmTer.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroDoisSec", templateExameUmSec.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroUmPri", templateExame.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroUmSeg", templateExameSeg.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroUmTer", templateExameTer.Rows.Count = 0)
            _RC.SetFormula("EscondaQuadroUmSec", templateExameSec.Rows.Count = 0)

            ' Charts are filled after all formulas, just before export. The stream is returned as
            ' the Using block disposes the report.
            crv.FillChartsDL54DisciplinaAnos(_RC, disciplinas)
            Dim stream = _RC.ExportToStream(tipo)
            _RC.Close()
            Return stream
        End Using
    End Function

    ''' <summary>
    ''' Each key names a formula in the given subreport and its value becomes that formula's text.
    ''' An empty dictionary sets nothing.
    ''' </summary>
    Private Sub FillPercentes(crRpt As EB135_RelatorioFinalPeriodoDisciplinaAnos, d As Dictionary(Of String, String), subName As String)
        For Each p In d
            crRpt.Subreports(subName).SetFormula(p.Key, p.Value)
        Next
    End Sub

    ''' <summary>
    ''' Carries the dialog's disciplines and period through the async task, alongside the session
    ''' and app data from DTOReport.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport
        Property Disciplinas As List(Of String)
        Property Periodo As PeriodoEB135
    End Class
End Class
