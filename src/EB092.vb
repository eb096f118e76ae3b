' Provides the print button for a report of hours attended by the students of one class, with
' monthly totals, for one of two periods of the school year. Print records the school ID, checks
' that a class is chosen and opens a chooser listing the two periods. The chooser's Escolheu event
' calls Imprime with the period key, its label and a minimum-hours flag. Imprime queries the
' service, loads the school's report logos, fills a seven-column month header for the period and
' publishes a PDF kept in _pdf.
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core

Public Class EB092
    Inherits ButtonTelerik
    Implements IAmReportButton
    Dim _send As Boolean = True

    Dim _pdf As Byte()
    ''' <summary>
    ''' Set by Print from ApplicationHelperEscola and read by Imprime to load logos, so Imprime
    ''' relies on Print having run first.
    ''' </summary>
    Dim _idEscola As Integer
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB092")
        ButtonToolTip = "Relação de horas frequentadas pelos alunos com totais do mês"
        Me.SetActionToPrintClick(New Action(AddressOf Print))
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    Public Sub [Print](ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CursoEFA, NivelEnsino.Pre_Escolar}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each name As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                data(name) = False
            Next
            data(ReportDataNeeded.Turma) = True
            Return data
        End Get
    End Property
    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession
        Dim appEscola = New ApplicationHelperEscola
        ' The school ID is stored before the class check, so it is updated even when the warning
        ' stops the flow.
        _idEscola = appEscola.ID

        If sh.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        Dim f = New JEscolhe_EB092
        AddHandler f.Escolheu, AddressOf Imprime
        ' The keys are the period codes, which Imprime passes to the service and tests when
        ' building the header. The value Imprime receives becomes MesXaMesY.
        Dim dic = New Dictionary(Of System.Int32, System.String)
        With dic
            .Item(1) = "Setembro a Dezembro"
            .Item(2) = "Janeiro a Julho"
        End With
        f.PopulateForm(Of Int32, String)(dic, "Período")
        f.ShowDialog()
    End Sub
    Private Sub Imprime(key As Object, value As Object, ValidarMinimoHoras As Boolean)
        Me.Cursor = Cursors.WaitCursor

        ' DTOReport supplies the session, holding the class and school year, and the application
        ' config used below.
        Dim n As New DTOReport()

        Dim tabela = New ImpressoesService().ImprimirMapa092(n.MySession.Report.FK_Turma, key, n.MyApp.Config.NumPautaTurmaProcesso, n.MyApp.Config.OrdenarPautaAlfabeticamente, ValidarMinimoHoras)
        Dim svc_t = New InovarServices.EnsinoBasico.TurmaService()
        Dim nomeTurma As String = svc_t.DaNomeTurmaParaImpressao(n.MySession.Report.FK_Turma, True)
        Dim svcUtil = New InovarServices.GLOBAL_.UtilService()

        ' Logos are loaded for the school ID saved in Print. Only Logotipo_FundoSocialEuropeu is
        ' used, as the footer image.
        Dim _logotipos = New ImagensService().DaLogotiposRelatoriosByte(_idEscola)

        Dim construtor = New Relatorios.Alunos.EB092.Construtor With {
                       .AnoLetivo = n.MySession.AnoLectivo.Texto,
                       .IDRelatorio = NomeReduzidoRelatorio,
                       .MesXaMesY = value,
                        .Turma = nomeTurma,
                        .ImagemRodape = _logotipos.Logotipo_FundoSocialEuropeu.ToImage
                       }
        Dim relatorio = New Relatorios.Alunos.EB092.Relatorio(construtor)

        Dim formulas = tabela.ToTypedList(Of Relatorios.Alunos.EB092.Formula)
        Dim dic = New Dictionary(Of String, Object)
        Dim cabecalho As Relatorios.Alunos.EB092.Cabecalho
        ' Period 1 fills Mes1 to Mes4 with Setembro to Dezembro and blanks Mes5 to Mes7. Period 2
        ' fills Mes1 to Mes7 from DaNomeMes for months 1 to 7. Any other key leaves the dictionary
        ' empty, so the header keeps its initial values.
        If CInt(key) = 1 Then
            dic.Add("Mes1", "Setembro") : dic.Add("Mes2", "Outubro") : dic.Add("Mes3", "Novembro") : dic.Add("Mes4", "Dezembro")
            For x As Integer = 5 To 7
                dic.Add("Mes" & x, "")
            Next
        ElseIf CInt(key) = 2 Then
            For x As Integer = 1 To 7
                dic.Add("Mes" & x, svcUtil.DaNomeMes(x, False))
            Next
        End If

        cabecalho = New Relatorios.Alunos.EB092.Cabecalho
        svcUtil.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB092.Cabecalho)(dic, cabecalho)
        relatorio.setCabecalhoDaTabela(cabecalho)
        relatorio.AddSource(formulas)

        ' SetToReport runs after the header and data are set and before publishing. The output is
        ' PDF in every case.
        relatorio.SetToReport()
        _pdf = PublishWithFileName(relatorio, _send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio)
        tabela.Dispose()
        Me.Cursor = Cursors.Default
    End Sub


End Class
