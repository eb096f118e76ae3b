' Defines a report button for the interim assessment sheet of one CEF class. A click, or
' Print(send) from outside, checks that the session has a class selected and opens the PrePrint
' options dialog with Imprime as its callback. Imprime loads the rows from either a semester
' interim moment or a period, then fills the EB079 builder with class, school and footer data. It
' takes the column titles from the first row, publishes the report and keeps the resulting bytes
' in _pdf. The _send flag set by Print(send) is read when publishing.
Imports System.ComponentModel
Imports Relatorios.Alunos.EB079.Construtor
Imports Relatorios.Common
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Web
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Core.Extensions.Data
Imports Telerik.Reporting

Public Class EB079i
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Starts as True and keeps whatever the last Print(send) call stored, since the click path
    ''' never resets it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only at the end of a successful Imprime; it stays Nothing or stale when any warning
    ''' exits early.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB079i")
        Me.ButtonToolTip = "Pauta de Avaliação Intercalar (CEF)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

#Region " IAmReportButton "

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag before running the same checks and dialog as a button click, so the later
    ''' publish sees it.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.CEF}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value starts as False, so the only requirement reported is a
            ' selected class.
            Dim retVal As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                retVal(value) = False
            Next
            retVal(ReportDataNeeded.Turma) = True
            Return retVal
        End Get
    End Property

#End Region

    Private Sub Print()
        Dim MySession = SessionHelper.GetFromSession
        ' A class key of 0 means no class is selected; nothing is opened in that case.
        If MySession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Schools using semesters are offered interim moments instead of periods, and this choice
        ' decides which branch Imprime takes.
        PrePrint.Open(AddressOf Imprime,
                      If(Vars.SingularCases.EscolaUsaSemestres(MySession.AnoLectivo.Inteiro),
                          Tuple.Create(PrePrint.Opcao.MomentosIntercalares, New Object() {}),
                          Tuple.Create(PrePrint.Opcao.Periodo, New Object() {})),
                      Tuple.Create(PrePrint.Opcao.Trancado, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.FormatoNomeAluno, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.MostraFaltas, New Object() {}),
                      Tuple.Create(PrePrint.Opcao.PDF_DOC_Excel, New Object() {}))
    End Sub

    Private Sub Imprime(data As PrePrintDTO)
        Dim MySession = SessionHelper.GetFromSession
        Dim PK_Turma = MySession.Report.FK_Turma

        Dim MyApp = ApplicationHelper.GetFromApplication

        Dim reportDto As New DTOReport
        Dim dtReportRows As New DataTable

        ' Reads the VerificaRF flag from the configuration row matched on the school key column,
        ' which is passed to both data sources below.
        Dim VerificaRF As Boolean = New InovarDal.DALENSINOBASICO.Configuracao(InovarDal.DALENSINOBASICO.Configuracao.Columns.Fk_Escola, 1).VerificaRF

        ' A non-null moment means the dialog ran in semester mode; otherwise data.Periodo drives
        ' the period path.
        If data.MomentoIntercalar IsNot Nothing Then
            ' Without an end date for the moment, the report stops with a warning before any data
            ' is fetched.
            If Not data.MomentoIntercalar.TemDataFim Then
                MyMsg.W("Não é possível imprimir este relatório porque as datas do momento selecionado não estão definidas.")
                Exit Sub
            End If

            dtReportRows = InovarServices.Semestres.Relatorios.EB079I.GetReport(PK_Turma, data.MomentoIntercalar, MyApp.Config.OrdenarPautaAlfabeticamente,
                                                                 MyApp.Config.NumPautaTurmaProcesso, data.Trancado, reportDto.MySession.AnoLectivo.Inteiro, VerificaRF, data.FormatoNomeAluno)


        Else
            ' In period mode the period must have an interim date for this class, or the report
            ' stops here.
            If Not AnoLectivoService.HasDataIntercalar(data.Periodo, MySession.Report.FK_Turma) Then
                MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do período não está definida.")
                Exit Sub
            End If

            dtReportRows = New Impressao.EB079I().Listar(
                PK_Turma, UtilsNewLayout.DaListaDatasPeriodosIntercalares(PK_Turma), data.Periodo, MyApp.Config.TotalAulasFaltasPorPeriodo,
                MyApp.Config.OrdenarPautaAlfabeticamente, MyApp.Config.NumPautaTurmaProcesso, data.Trancado, VerificaRF, data.FormatoNomeAluno)
        End If

        ' Builds the period label from whichever of moment or period is set, so one header serves
        ' both paths.
        Dim FullPeriodoStr = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(data.MomentoIntercalar, data.Periodo, True)

        ' This check also guards the Rows(0) access below, which would fail on an empty table.
        If dtReportRows.Rows.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            Exit Sub
        End If

        Dim MyTurmasService As New TurmaService
        Dim MyCursoService As New CurriculosServiceNovoLayout
        Dim MyEscolaService As New InovarServices.GLOBAL_.EscolaService

        ' Footer titles, names and the hide flags used in the configuration object all come from
        ' this one lookup.
        Dim resDTO As DTOReport.FooterDataPautaFrequencia = reportDto.GetFooterDataPautaFrequencia(PK_Turma)

        Dim myRow As DataRow = dtReportRows.Rows(0)

        Dim MyReport As Relatorios.Alunos.EB079

        Dim ConstrutorRelatorio As New Relatorios.Alunos.EB079.Construtor

        ConstrutorRelatorio.IDRelatorio = Me.NomeReduzidoRelatorio
        ConstrutorRelatorio.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
        ConstrutorRelatorio.Turma = MyTurmasService.DaDesignacaoTurma(PK_Turma)
        ConstrutorRelatorio.TituloSecretario = resDTO.TituloSecretario
        ConstrutorRelatorio.Secretario = resDTO.Secretario
        ConstrutorRelatorio.TituloDocente = resDTO.TituloDocente
        ConstrutorRelatorio.DT = resDTO.DT
        ConstrutorRelatorio.OrgaoGestao = resDTO.OrgaoGestao
        ConstrutorRelatorio.NomeOrgaoGestao = resDTO.NomeOrgaoGestao
        ConstrutorRelatorio.Legenda = ""
        ConstrutorRelatorio.Periodo = FullPeriodoStr
        ConstrutorRelatorio.Ano = MyTurmasService.DaNomeAnoTurma(PK_Turma)
        ConstrutorRelatorio.Escola = MyEscolaService.DaNomeEscolaPelaTurma(PK_Turma)
        ' Takes the entry for this class from the course data map and uses its element at index 1
        ' as the course name.
        ConstrutorRelatorio.CursoCEF = (MyCursoService.DaDadosCursosPelasTurmas({PK_Turma}.ToList))(PK_Turma)(1)
        ConstrutorRelatorio.MostraFaltas = data.MostraFaltasPautas

        MyReport =
            New Relatorios.Alunos.EB079(
                ConstrutorRelatorio,
                New Relatorios.Alunos.EB079.Configuracao With {.EscondeDT = resDTO.EscondeDT,
                                                               .EscondeSecretario = resDTO.EscondeSecretario,
                                                               .EscondeDiretor = resDTO.EscondeDiretor,
                                                               .EscondeData = resDTO.EscondeData,
                                                               .ComSombreado = False})


        ' Column titles are read only from the first row, so all rows are assumed to share the
        ' same Disc1 to Disc20 layout.
        MyReport.SetCabecalhoDaTabela(New Relatorios.Alunos.EB079.Cabecalho With {
            .Disc1 = DataRows.Try(myRow, "Disc1"),
            .Disc2 = DataRows.Try(myRow, "Disc2"),
            .Disc3 = DataRows.Try(myRow, "Disc3"),
            .Disc4 = DataRows.Try(myRow, "Disc4"),
            .Disc5 = DataRows.Try(myRow, "Disc5"),
            .Disc6 = DataRows.Try(myRow, "Disc6"),
            .Disc7 = DataRows.Try(myRow, "Disc7"),
            .Disc8 = DataRows.Try(myRow, "Disc8"),
            .Disc9 = DataRows.Try(myRow, "Disc9"),
            .Disc10 = DataRows.Try(myRow, "Disc10"),
            .Disc11 = DataRows.Try(myRow, "Disc11"),
            .Disc12 = DataRows.Try(myRow, "Disc12"),
            .Disc13 = DataRows.Try(myRow, "Disc13"),
            .Disc14 = DataRows.Try(myRow, "Disc14"),
            .Disc15 = DataRows.Try(myRow, "Disc15"),
            .Disc16 = DataRows.Try(myRow, "Disc16"),
            .Disc17 = DataRows.Try(myRow, "Disc17"),
            .Disc18 = DataRows.Try(myRow, "Disc18"),
            .Disc19 = DataRows.Try(myRow, "Disc19"),
            .Disc20 = DataRows.Try(myRow, "Disc20")
        })
        MyReport.AddSource(dtReportRows)

        ' Stores the published bytes so callers can read them through the PDF property.
        _pdf = PublishWithFileName(MyReport, _send, data.Formato, data.Extensao, NomeReduzidoRelatorio)

        dtReportRows.Dispose()
    End Sub

End Class
