' Produces a daily report of hours that the students of one class attended during one month. Print
' checks the class selection, works out whether the class is CEF and stores that in _isCEF, then
' opens the pre-print dialog with month, format, minimum-hours and Saturday options; CEF classes
' also get ECT and recovered-absence options. GeraRelatorio, the dialog callback, lists the
' month's included days, queries the rows, labels the day columns and publishes the report,
' keeping the bytes in _pdf. GeraRelatorio reads _isCEF, so Print must run first.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Numbers
Imports System.Math
Imports System.Web
Imports InovarServices.GLOBAL_

Public Class EB085
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB085")
        ButtonToolTip = "Relação de horas frequentadas pelos alunos - DIÁRIO"
        SetActionToPrintClick(Sub() Print())
    End Sub

    Private _send As Boolean = True
    Private _pdf() As Byte
    ''' <summary>
    ''' Set in Print and read in GeraRelatorio to choose the title suffix.
    ''' </summary>
    Private _isCEF As Boolean
    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only CEF, professional courses and secondary are listed.
            Return {InovarServices.EnsinoBasico.NivelEnsino.CEF,
                    InovarServices.EnsinoBasico.NivelEnsino.CursosProfissionais,
                    InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim list As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                list(item) = False
            Next
            list(ReportDataNeeded.Turma) = True

            Return list
        End Get
    End Property

    Private Sub Print()

        'Verificar o nivel de ensino
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        Dim pkTurma As Integer = oSessionHelper.Report.FK_Turma

        If pkTurma = 0 AndAlso oSessionHelper.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Dim listOpcoes As List(Of Tuple(Of PrePrint.Opcao, Object())) = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Mes, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_Excel, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComHorasMinimasParaSubsidioAlimentacao, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComSabado, New Object() {})
        }.ToList()

        Dim tService As New TurmaServiceNovoLayout
        ' The level check uses FK_Turma.
        Dim dicNivelEnsino = tService.VerificaAnoTurmaPelaTurma(pkTurma)

        'Verificar a turma 
        _isCEF = dicNivelEnsino IsNot Nothing AndAlso dicNivelEnsino.ContainsKey(NivelEnsino.CEF) AndAlso dicNivelEnsino(NivelEnsino.CEF)

        ' _isCEF is True only when the dictionary exists, has a CEF key and that key is True. In
        ' that case two extra options are offered; the recovered-absence option receives the text
        ' "Incluir faltas recuperadas" and True as its arguments.
        If _isCEF Then
            listOpcoes.AddRange(
            New Tuple(Of PrePrint.Opcao, Object())() {
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.IncluirAssiduidadeECTExclusivo, New Object() {}),
                Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComFaltasRecuperadas, New Object() {"Incluir faltas recuperadas", True})
            }.ToList()
        )
        End If

        PrePrint.Open(AddressOf GeraRelatorio,
                      listOpcoes.ToArray())
    End Sub

    Private Sub GeraRelatorio(ByVal data As PrePrintDTO)
        Me.Cursor = Cursors.WaitCursor

        Dim diasPassados As New List(Of Date)
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        Dim oAppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim ano As Integer = oSessionHelper.AnoLectivo.Inteiro
        ' Months before September belong to the second calendar year of the school year. With the
        ' year stored as N, month 3 uses N + 1 and month 10 uses N.
        If data.MesNumero < 9 Then ano += 1

        ' Sundays are always left out; Saturdays are left out unless the Saturday option was
        ' chosen.
        Dim diasProibidos As List(Of DayOfWeek) = {DayOfWeek.Sunday}.ToList
        If Not data.ComSabado Then diasProibidos.Add(DayOfWeek.Saturday)

        ' Builds the ordered list of included days in the month. For example, a 31-day month that
        ' starts on a Monday, without Saturdays, gives 23 days.
        For dia As Integer = 1 To DateTime.DaysInMonth(ano, data.MesNumero)
            Dim testeDia As New Date(ano, data.MesNumero, dia)
            If Not diasProibidos.Contains(testeDia.DayOfWeek) Then diasPassados.Add(testeDia)
        Next

        Dim oTurma As New InovarServices.EnsinoBasico.ImpressoesService
        ' The data query and the class name both use FK_Turma.
        Dim pkTurma As Integer = oSessionHelper.Report.FK_Turma
        Dim dt As DataTable = oTurma.ImprimirMapa085e088(
            pkTurma,
            diasPassados,
            oAppHelper.Config.NumPautaTurmaProcesso,
            oAppHelper.Config.OrdenarPautaAlfabeticamente,
            data.ComHorasMinimasParaSubsidioAlimentacao,
            data.IncluirAssiduidadeECT,
            data.IncluirAssiduidadeECTApenas,
            data.ConsiderarFaltasRecuperadas,
            data.ComSabado)

        Dim oTurmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim nomeTurma As String = oTurmaService.DaNomeTurmaParaImpressao(pkTurma, True)
        Dim oUtilService As New InovarServices.GLOBAL_.UtilService
        Dim oUtilEBService As New InovarServices.EnsinoBasico.UtilService

        Dim oConstrutor As New Relatorios.Alunos.EB085.Construtor() With {
            .AnoLetivo = oSessionHelper.AnoLectivo.Texto,
            .DataDeXaY = data.MesDesignacao,
            .IDRelatorio = NomeReduzidoRelatorio,
            .Turma = nomeTurma
        }
        Dim isCeis As Boolean = (New TurmaServiceNovoLayout).CheckTurmaFinanciadaPOPH(pkTurma)
        Dim txtTitulo As String = "RELAÇÃO DE HORAS FREQUENTADAS PELOS ALUNOS - DIÁRIO"
        If (_isCEF) Then
            ' For CEF classes, the title ends with GLOBAL when ECT attendance is included, ESTÁGIO
            ' when only ECT is requested, and AULAS otherwise.
            txtTitulo = $"{txtTitulo} - ({If(data.IncluirAssiduidadeECT, "GLOBAL", If(data.IncluirAssiduidadeECTApenas, "ESTÁGIO", "AULAS"))})"
        End If
        Dim oReport As New Relatorios.Alunos.EB085(oConstrutor, isCeis, txtTitulo, data.ComSabado)

        Dim list = dt.ToTypedList(Of Relatorios.Alunos.EB085.Formula)
        For Each f In list
            ' Every row gets the same minimum daily hours value, fetched from the service once per
            ' row.
            f.NumeroHorasMinimoDia = oUtilEBService.DaNumeroHorasMinimoDia()
        Next

        Dim valoresDia As New Dictionary(Of String, Object)
        Dim cabecalhoDias As New Relatorios.Alunos.EB085.CabecalhoDias

        ' Header Dia n holds the day of the month of the nth included day. In the Monday-start
        ' example, Dia5 is 5 and Dia6 is 8, because the weekend is skipped.
        For index As Integer = 1 To diasPassados.Count
            Dim vDia As String = ""
            If index <= diasPassados.Count Then vDia = diasPassados(index - 1).Day
            valoresDia("Dia" & index) = vDia
        Next

        oUtilService.SetValuesOfDictionaryTo(valoresDia, cabecalhoDias)
        oReport.SetCabecalhoDaTabela(cabecalhoDias)

        oReport.AddSource(list)
        ' Any format other than PDF is published with the .xls extension, and the returned bytes
        ' are kept for the PDF property.
        _pdf = PublishWithFileName(oReport, _send, data.Formato, If(data.Formato = InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", ".xls"), NomeReduzidoRelatorio)

        Me.Cursor = Cursors.Default
    End Sub

End Class
