' Builds the support-lesson absence map for one teacher, subject and support group. A click runs
' Print, which checks three session report fields and then opens a date-range dialog whose
' callback is Imprime. Imprime queries the data, fills the report header from session values and
' publishes the report as PDF or Excel. The print-or-send choice is held in _send, which the
' interface overload sets before it calls the same private Print.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions.Dates

Public Class EB082
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB082")
        ButtonToolTip = "Mapa de Faltas das Aulas de Apoio"
        SetActionToPrintClick(Sub() Print())
    End Sub

    ''' <summary>
    ''' Defaults to True; once the interface Print(send) sets it, the value stays for later clicks
    ''' because nothing resets it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Returned through PDF; Imprime sets it to Nothing when the query finds no rows.
    ''' </summary>
    Private _pdf() As Byte


    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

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

    ''' <summary>
    ''' Entry point for callers that hold the button through the interface: it records the send
    ''' flag, then runs the same checks and dialog as a click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub


    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so no teaching level is listed for this report.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim list As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value starts as False, so the dictionary has a key for each
            ' member; only the three selections below are switched on.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                list(item) = False
            Next

            list(ReportDataNeeded.Professor) = True
            list(ReportDataNeeded.Disciplina) = True
            list(ReportDataNeeded.GrupoApoio) = True

            Return list
        End Get
    End Property

    Private Sub Print()
        Dim dic As New Dictionary(Of String, Boolean)
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        ' Each key is the message to show, and each value is True when that selection is missing.
        ' For example, FK_Professor = 0 gives True for the teacher message.
        dic("Não seleccionou o docente.") = oSessionHelper.Report.FK_Professor = 0
        dic("Não seleccionou a disciplina.") = oSessionHelper.Report.FK_Disciplina = 0
        dic("Não indicou o nome do grupo.") = oSessionHelper.Report.Reporting_Nome_Grupo_Apoio = ""

        ' When BadDataOn reports a problem in the dictionary, the print stops before the date
        ' dialog opens.
        If Utils.BadDataOn(dic) Then Exit Sub

        'Diálogo de selecção de datas
        Dim oCtrl As New JDataInicioDataTermo()
        With oCtrl
            ' The dialog calls Imprime with the chosen start date, end date and output format.
            .DatasEscolhidas = AddressOf Imprime
            .PopulateForm("Faltas de Aulas de Apoio", "")
            .ShowDialog()
        End With
    End Sub

    Private Sub Imprime(ByVal dataInicio As Date, ByVal dataTermo As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        Me.Cursor = Cursors.WaitCursor

        Dim oImpressoesService As New InovarServices.EnsinoBasico.ImpressoesServiceNovoLayout
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        Dim oAppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim dt As DataTable
        dt = oImpressoesService.ImprimeEB082(oSessionHelper.Report.FK_Professor,
                                   oSessionHelper.Report.FK_Disciplina,
                                   oSessionHelper.Report.Reporting_Nome_Grupo_Apoio,
                                   dataInicio,
                                   dataTermo,
                                   oAppHelper.Config.OrdenarPautaAlfabeticamente,
                                   oAppHelper.Config.NumPautaTurmaProcesso,
                                   oSessionHelper.AnoLectivo.Inteiro)
        ' When there are no rows, the cursor is restored before the warning and the method returns
        ' without building or publishing a report.
        If dt.Rows.Count = 0 Then
            Me.Cursor = Cursors.Default
            MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
            _pdf = Nothing
            Exit Sub
        End If

        Dim oConstrutor As New Relatorios.Alunos.EB082.Construtor With {
            .DataFim = dataTermo.To_ddmmyyyy_ZeroPadded,
            .DataInicio = dataInicio.To_ddmmyyyy_ZeroPadded,
            .Disciplina = oSessionHelper.Report.Reporting_Nome_Disciplina,
            .Docente = oSessionHelper.Report.Nome_Professor,
            .Grupo = oSessionHelper.Report.Reporting_Nome_Grupo_Apoio,
            .IDRelatorio = NomeReduzidoRelatorio}

        Dim oReport As New Relatorios.Alunos.EB082(oConstrutor)

        Dim list = dt.ToTypedList(Of Relatorios.Alunos.EB082.Formula)

        oReport.AddSource(list)

        ' Any format other than PDF gets the .xls extension.
        PublishWithFileName(oReport, _send, formato, If(formato = InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", ".xls"), NomeReduzidoRelatorio)

        dt.Dispose()

        Me.Cursor = Cursors.Default
    End Sub


End Class
