' Provides the print button for a daily report of hours attended by the students of one class over
' a chosen date range. Print checks the class and opens a date dialog whose callback is Imprime.
' Imprime builds the list of dates and passes it to GetSplittedList with 23. For each resulting
' group, it queries the service, builds a report whose header holds that group's day numbers and
' adds it as a page. Publishing happens once after the loop, in the format chosen in the dialog,
' and the result is kept in _pdf.
Imports InovarServices.EnsinoBasico
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core
Imports InovarServices.GLOBAL_
Public Class EB088
    Inherits ButtonTelerik
    Implements IAmReportButton
    Dim _send As Boolean = True

    Dim _pdf As Byte()
    ''' <summary>
    ''' Maximum span in days. It is passed to the dialog and also used as the loop bound in Imprime,
    ''' so at most 31 dates (offsets 0 to 30) are printed.
    ''' </summary>
    Const DiasDiferenca As Integer = 30


    Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB088")
        ButtonToolTip = "Relação de Horas Frequentadas pelos Alunos - DIÁRIO"

        Me.SetActionToPrintClick(New Action(AddressOf Print))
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
            Return ButtonText
        End Get
    End Property
    Public Sub [Print](ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CursoEFA}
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

        If sh.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' The dialog shows download options, so the user picks the output format, which arrives as
        ' Imprime's third argument.
        Dim form = New JDataInicioDataTermo With {._DiasDiferenca = DiasDiferenca,
                                                  ._MostraDownloadOptions = True,
                                                  .DatasEscolhidas = AddressOf Imprime
                                                  }
        form.PopulateForm("DATAS", "")
        form.ShowDialog()
    End Sub
    Private Sub Imprime(dataInicio As Date, dataTermo As Date, formato As InovarMais.Core.Shared.DownloadContentType)
        Me.Cursor = Cursors.WaitCursor

        Dim App = ApplicationHelper.GetFromApplication
        Dim sh = SessionHelper.GetFromSession


        Dim listaDatas = New List(Of DateTime)
        ' For example, start 1 March and end 10 March gives 10 dates. Start 1 March and end 20
        ' April stops at offset 30, giving 1 to 31 March. An end date before the start gives an
        ' empty list.
        For x = 0 To DiasDiferenca
            Dim dataIni = dataInicio.AddDays(x)
            If dataIni.Date > dataTermo.Date Then Exit For
            listaDatas.Add(dataIni)
        Next

        Dim util = New InovarServices.GLOBAL_.UtilService()
        For Each maxiLista In util.GetSplittedList(Of DateTime)(listaDatas, 23)
            ' Each group is one query and one page. The class name and the POPH check are repeated
            ' for every group.
            Dim tabela = New ImpressoesService().ImprimirMapa085e088(sh.Report.FK_Turma, maxiLista, App.Config.NumPautaTurmaProcesso, App.Config.OrdenarPautaAlfabeticamente, True, False, False, False)
            Dim svc_t = New InovarServices.EnsinoBasico.TurmaService()
            Dim nomeTurma As String = svc_t.DaNomeTurmaParaImpressao(sh.Report.FK_Turma, True)

            ' DataDeXaY uses the whole chosen range, so every page shows the same range even
            ' though each page holds only its group's days.
            Dim construtor = New Relatorios.Alunos.EB088.Construtor With {
                           .AnoLetivo = sh.AnoLectivo.Texto,
                           .DataDeXaY = $"De {dataInicio.To_ddmmyyyy_ZeroPadded} Até {dataTermo.To_ddmmyyyy_ZeroPadded}",
                           .IDRelatorio = NomeReduzidoRelatorio,
                           .Turma = nomeTurma,
                           .MostraImagemRodape = New TurmaServiceNovoLayout().CheckTurmaFinanciadaPOPH(sh.Report.FK_Turma)
                           }
            Dim relatorio = New Relatorios.Alunos.EB088(construtor)

            Dim formulas = tabela.ToTypedList(Of Relatorios.Alunos.EB088.Formula)
            Dim dic = New Dictionary(Of String, Object)
            Dim cabecalho = New Relatorios.Alunos.EB088.CabecalhoMes

            ' Fills all 23 day columns. A group of 8 dates, say 24 to 31 March, sets Dia1 to Dia8
            ' to 24 through 31 and sets Dia9 to Dia23 to empty strings.
            For x = 1 To 23
                Dim data As String = ""
                If x <= maxiLista.Count Then
                    data = maxiLista(x - 1).Day
                End If
                dic("Dia" & x) = data
            Next

            util.SetValuesOfDictionaryTo(Of Relatorios.Alunos.EB088.CabecalhoMes)(dic, cabecalho)
            relatorio.SetCabecalhoDaTabela(cabecalho)
            relatorio.AddSource(formulas)
            AddPage(relatorio, formato, False)

        Next
        ' Runs after all pages are added. PDF gets .pdf and any other format gets .xls.
        _pdf = PublishWithFileName(_send, formato, If(formato = InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", ".xls"), NomeReduzidoRelatorio, False)

        Me.Cursor = Cursors.Default
    End Sub

End Class
