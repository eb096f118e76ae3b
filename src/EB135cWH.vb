' Builds an end-of-period statistics report by school year and subject as a Crystal Reports
' document, exports it as PDF or Word, and either downloads it or publishes it on the bus. A click
' runs the parameterless Print, which checks the school NIF and the selected year, then opens
' PrePrint with format and period or moment options. PrePrint calls back Print(PrePrintDTO), which
' stores the format and extension and starts an ASyncTask. That task runs Imprime to build the
' data model into the modelo field, then Finish renders it through FazReport and delivers it.
' State passes between these steps only through fields, so Imprime must complete before Finish
' reads modelo.
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common
Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico
Imports DW
Imports Telerik.Reporting
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarMais.Core

Public Class EB135cWH
    Inherits ButtonReport
    Implements IAmReportButton


    Public Sub New()
        MyBase.New()

        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB135c")
        Me.ButtonToolTip = "Relatório de final de período ano disciplinas."
        ' The click starts the chain through the private parameterless Print overload.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Interface IAmReportButton"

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
            ' The same name is used as the base of the downloaded file name and of the published
            ' message in Finish.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

#End Region

    ''' <summary>
    ''' True by default, so a plain click sends the file to the browser; Print(False) routes the
    ''' result to the bus instead.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()


    Private mPressisence As NewModelPersistence
    Private modelo As CRViewModelDataWareHousingAnoDisciplina
    Private _erro As String

    ''' <summary>
    ''' Holds the exported streams that Finish merges or zips before delivery.
    ''' </summary>
    Private _lpdf As List(Of IO.Stream) = New List(Of IO.Stream)
    ''' <summary>
    ''' Shadows hides a base member with the same name; it is set from the PrePrint choice and
    ''' controls both the export format and how the streams are combined.
    ''' </summary>
    Private Shadows _tipo As DownloadContentType
    Private _extensao As String


    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag is stored before the dialog opens because Finish reads it only after the
        ' asynchronous work. It stays set for later prints until changed again.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.Preescolar, NivelEnsino.PrimeiroCiclo, NivelEnsino.SegundoCiclo, NivelEnsino.TerceiroCiclo}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every data flag starts False and only Anos is switched on, so callers need to supply
            ' only year data.
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)()
            For Each obj As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                d(obj) = False
            Next
            d(ReportDataNeeded.Anos) = True
            Return d
        End Get
    End Property


    Private Overloads Sub Print()
        ' The NIF is checked on the application-wide helper and again on the session-bound one.
        ' Both must be numeric, because Imprime passes the NIF into the model.
        If Not IsNumeric(ApplicationHelper.GetFromApplication().Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o nif da escola definido.")
            Return
        End If
        Dim s As SessionHelper = SessionHelper.GetFromSession()
        Dim app As ApplicationHelper = New ApplicationSession(Me.SessionId()).App

        If Not IsNumeric(app.Escola.NIF) Then
            MyMsg.W("Para imprimir este relatório tem de ter o nif da escola definido.")
            Return
        End If

        ' Zero means no school year has been chosen for the report.
        If (s.Report.IDAnoEscolarRelatorioTurmas = 0) Then
            MyMsg.W("Não selecionou o ano escolar.")
            Return
        End If

        ' When the school uses semesters, PrePrint asks for a moment tied to the selected year;
        ' otherwise it asks for a period. The PDF/DOC format choice is always offered.
        Dim usamomentos = Vars.SingularCases.EscolaUsaSemestres(s.AnoLectivo.Inteiro)

        Dim options As Tuple(Of PrePrint.Opcao, Object())() = {Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                                                               If(usamomentos,
                                                               Tuple.Create(PrePrint.Opcao.MomentosAnoLetivoIdAno, New [Object]() {s.Report.IDAnoEscolarRelatorioTurmas}),
                                                               Tuple.Create(PrePrint.Opcao.Periodo, New Object() {}))
                                                               }
        ' PrePrint invokes the Print(PrePrintDTO) overload once the user confirms.
        PrePrint.Open(AddressOf Print, options)


    End Sub

    Private Overloads Sub Print(data As PrePrintDTO)
        _extensao = data.Extensao
        _tipo = data.Formato
        Dim s As SessionHelper = SessionHelper.GetFromSession()
        Dim periodo As PeriodoEB135 = CRViewModelDataWareHousingBase.GetPeriodoEnum(data.Periodo, data.Momento)

        Dim dto As New CrViewModelDTOTurmas With {.IDAnoEscolarRelatorioTurmas = s.Report.IDAnoEscolarRelatorioTurmas, .Periodo = periodo, .LTurmas = s.Report.ListaTurmasRelatorioFinalDePeriodoTurma}

        Dim asy As New ASyncTask
        ' Imprime runs first with the dto, then Finish runs with the same dto. This order is why
        ' modelo is ready when Finish uses it.
        asy.Run(AddressOf Imprime, dto, AddressOf Finish, dto)


    End Sub

    Private Sub Finish(d As CrViewModelDTOTurmas)
        Dim ano As DW.Ano = New CurriculosServiceNovoLayout().DaNomeAnoEscolarByIDAno(d.IDAnoEscolarRelatorioTurmas)

        ' Pdf maps to PortableDocFormat; any other choice falls back to WordForWindows.
        Dim fm = If(_tipo = DownloadContentType.Pdf, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat, CrystalDecisions.Shared.ExportFormatType.WordForWindows)

        Dim level = DW.LevelEnum.GetLevelByID(d.MySession.Report.IDAnoEscolarRelatorioTurmas)
        _lpdf.Add(FazReport(modelo, level, d.MyApp.Escola.NomeImpressao, fm))

        If _lpdf.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Return
        End If

        ' PDF streams are joined into one document; Word streams are compressed into an archive
        ' whose entries use ".doc".
        Dim dt = If(_tipo = DownloadContentType.Pdf, Utils.JuntarVariosPDFsNumSo(Me, _lpdf, False), Zip.CompressStreamsToByteArray(_lpdf, ".doc"))

        If _send Then
            Me.SendFile(dt, Me.NomeReduzidoRelatorio & _extensao, _tipo)
        Else
            Bus.Publish(Of EnsinoBasico.Msg.ImprimeRelatorio)(New EnsinoBasico.Msg.ImprimeRelatorio(Me.SessionId, dt, Me.NomeReduzidoRelatorio, _extensao, _tipo))
        End If

        _lpdf.Clean()
    End Sub

    Private Sub Imprime(d As CrViewModelDTOTurmas)
        Dim nivelEnsino = DW.LevelEnum.GetLevelByID(d.MySession.Report.IDAnoEscolarRelatorioTurmas)
        ' The heavy data gathering happens here, on the background task. It uses the school year's
        ' teaching level, the numeric year, the chosen period, and the school's Açores flag and
        ' NIF.
        modelo = New CRViewModelDataWareHousingAnoDisciplina(DW.TipoEnsino.Regular, nivelEnsino, d.MySession.AnoLectivo.Inteiro, d.Periodo, d.MyApp.Escola.Acores,
                                                                 d.MyApp.Escola.NIF)
    End Sub

    Private Function FazReport(crv As CRViewModelDataWareHousingAnoDisciplina, level As DW.LevelEnum, nomeEscola As String, tipo As CrystalDecisions.Shared.ExportFormatType) As IO.Stream
        ' Each subject subreport shows up to 12 columns, so EB135_SubC covers subjects 1–12 and
        ' EB135_SubCa covers subjects 13–24.
        Const MAX_DISCIPLINAS As Integer = 12
        Dim r As DTOReport = New DTOReport
        Dim app As ApplicationHelper = ApplicationHelper.GetFromApplication()
        Dim primeiroCiclo As Boolean = level.NivelDeEnsino.Equals(DW.NivelDeEnsino.PrimeiroCiclo)

        ' First-cycle years use a separate layout and skip the per-subject statistics subreports
        ' below.
        Dim report As CrystalDecisions.CrystalReports.Engine.ReportClass = If(primeiroCiclo = False, New EB135_RelatorioFinalPeriodoAnoDisciplinas,
                                                                               New EB135_RelatorioFinalPeriodoAnoDisciplinasPrimeiroCiclo)
        Dim periodo As String = crv.GetNomePeriodo()
        Dim grafico = crv.GetGraficoDL54()

        ' Using disposes the report even if one of the fill or export steps throws.
        Using report
            Dim nomeModelo = level.NomeReduzido
            crv.FillInfoReport(report, nomeModelo, periodo, crv.GetAno(), nomeEscola, r.MySession.AnoLectivo.Texto)
            report.Subreports("EB135_SubA").Database.Tables(0).SetDataSource(crv.GetDAD1(level))
            report.SetFormula("SuprimirAssinatura", True)
            crv.FillNotas(report, crv.GetListaDeNotas().ToArray)
            crv.FillPercents(report, crv.GetDAD2(level))
            crv.FillChartNotas(report, crv.GetChart(level))
            crv.FillInfoSubReport(report, "EB135_SubB", nomeModelo, periodo, crv.GetAno(), nomeEscola, r.MySession.AnoLectivo.Texto)
            ' For example, 15 subjects gives True and 12 gives False.
            Dim temMaisDeDozeDisciplinas = crv.GetNomesDisciplinas(level).Count > MAX_DISCIPLINAS

            report.SetFormula("MaisDeDoze", temMaisDeDozeDisciplinas)

            If primeiroCiclo = False Then

                Dim dt As DataTable = crv.GetGtatistcsDAAno(0, level)
                ' An offset of 12 selects the second block of subjects for EB135_SubCa.
                Dim dt1 As DataTable = crv.GetGtatistcsDAAno(MAX_DISCIPLINAS, level)

                report.Subreports("EB135_SubC").Database.Tables(0).SetDataSource(dt)
                report.Subreports("EB135_SubCa").Database.Tables(0).SetDataSource(dt1)

                ' primeiroCiclo is always False inside this branch, so column 14 of both
                ' subreports is headed "Media".
                FillNomeDisciplina(crv.GetNomesDisciplinas(level, 0, MAX_DISCIPLINAS), MAX_DISCIPLINAS, report, "EB135_SubC", primeiroCiclo)
                FillNomeDisciplina(crv.GetNomesDisciplinas(level, MAX_DISCIPLINAS, MAX_DISCIPLINAS), MAX_DISCIPLINAS, report, "EB135_SubCa", primeiroCiclo)
            End If

            Dim obj = crv.GetCategoriasAvaliacao()
            ' Both gradings are rendered as range strings joined with " - ": one for every
            ' category and one for the success categories only.
            Dim TODOS = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.TODAS, obj, " - ")
            Dim AS_SUCESSO = ClassesNotas.GetGamaAsStringBySucesso(ClassesNotasTipoSucesso.ASSUCESSO, obj, " - ")

            crv.FillGamasSucessoInsucesso(report, AS_SUCESSO, TODOS)

            report.Subreports("EB135_Sub_a").Database.Tables(0).SetDataSource(crv.GetDAD3(level))

            r.FillHeader(report.Subreports("EB_Cabecalho_Oficial_1.rpt"))
            r.FillFooter(report.Subreports("Sub_EB_rodape_A4_vertical_3.rpt"), NomeReduzidoRelatorio)


            ' The class director field is left blank; the president field shows the school's
            ' management body name.
            report.DataDefinition.FormulaFields("DiretorTurma").Text = "".ToCrystal(True)
            report.DataDefinition.FormulaFields("Presidente").Text = app.Escola.NomeOrgaoGestao.ToCrystal(True)

            crv.FillChartDL54AnoDisciplinas(report, grafico)

            ' Export happens before Close so that the returned stream holds the rendered report.
            Dim s = report.ExportToStream(tipo)
            report.Close()
            Return s
        End Using
    End Function

    ''' <summary>
    ''' Sets formulas Turma1 up to the maximum with subject names, blanks the unused slots, then
    ''' writes the column 14 heading. For example, 5 names with a maximum of 12 fill Turma1–Turma5,
    ''' blank Turma6–Turma12 and set Turma14.
    ''' </summary>
    Sub FillNomeDisciplina(disciplinas As List(Of String), numeroMaxinoDisciplinas As Integer, crRpt As CrystalDecisions.CrystalReports.Engine.ReportClass,
                           subReportName As String, percSucessoEmVezMedia As Boolean)
        Dim indice As Integer = 1
        Dim iniciar As Integer = numeroMaxinoDisciplinas - disciplinas.Count

        For Each b In disciplinas
            ' Names past the twelfth are ignored, whatever maximum is passed.
            If indice > 12 Then Exit For
            crRpt.Subreports(subReportName).SetFormula("Turma" & indice, b)
            indice += 1
        Next
        ' The body indexes by indice rather than i, so blanking starts right after the last name
        ' written.
        For i = indice To numeroMaxinoDisciplinas
            If indice > numeroMaxinoDisciplinas Then Exit For
            crRpt.Subreports(subReportName).SetFormula("Turma" & indice, "")
            indice += 1
        Next
        If percSucessoEmVezMedia Then
            crRpt.Subreports(subReportName).SetFormula("Turma" & 14, "% Sucesso")
        Else
            crRpt.Subreports(subReportName).SetFormula("Turma" & 14, "Media")
        End If
    End Sub

End Class
