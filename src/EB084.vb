' Produces the report of hours that students attended per subject, for one or more classes. Print
' requires a class selection and opens the pre-print dialog with date range, minimum hours,
' PDF/Excel, abbreviated-name and ECT options; DatasEscolhidas then calls GeraRelatorio for each
' class. GeraRelatorio fetches the class subjects and one wide data table, then splits it into
' pages of at most eleven subjects. Each page goes to ImprimeMapa_Telerik, which adds one page to
' the output. The pages are published together at the end, and the returned bytes are kept in
' _pdf.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.DALDTOs
Imports InovarMais.Core.Extensions.Dates

Public Class EB084
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB084")
        ButtonToolTip = "Relação das horas frequentadas pelos alunos"
        SetActionToPrintClick(Sub() Print())
    End Sub

    Private _send As Boolean = True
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

            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                list(item) = False
            Next
            list(ReportDataNeeded.Turma) = True
            list(ReportDataNeeded.Turmas) = True
            Return list
        End Get
    End Property

    Private Sub Print()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        If oSessionHelper.Report.FK_Turma = 0 AndAlso oSessionHelper.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrePrint.Open(AddressOf DatasEscolhidas, PrePrint.Opcao.DataInicio_DataTermo,
                                                 PrePrint.Opcao.HorasMinimasParaSubsidioAlimentacao,
                                                 PrePrint.Opcao.PDF_Excel,
                                                 PrePrint.Opcao.NomeAlunoAbreviado,
                                                 PrePrint.Opcao.IncluirAssiduidadeECT)
    End Sub

    Private Sub DatasEscolhidas(ByVal data As PrePrintDTO)


        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        ' More than one entry in Turmas, or no FK_Turma, triggers the loop. With exactly one
        ' entry and FK_Turma set, FK_Turma is used instead.
        If oSessionHelper.Report.Turmas.Count > 1 OrElse oSessionHelper.Report.FK_Turma = 0 Then
            For Each kPi As KeyValuePair(Of Integer, String) In oSessionHelper.Report.Turmas
                GeraRelatorio(kPi.Key, data.DataInicio, data.DataTermo, data.Formato, data.HorasMinimasParaSubsidioAlimentacao, data.NomeAbreviado, data.IncluirAssiduidadeECT)
            Next
        Else
            GeraRelatorio(oSessionHelper.Report.FK_Turma, data.DataInicio, data.DataTermo, data.Formato, data.HorasMinimasParaSubsidioAlimentacao, data.NomeAbreviado, data.IncluirAssiduidadeECT)
        End If

        ' Publishes all pages added for every class and keeps the returned bytes for the PDF
        ' property.
        _pdf = PublishWithFileName(_send, data, NomeReduzidoRelatorio)

    End Sub


    Private Sub GeraRelatorio(ByVal pkTurma As Integer, inicio As Date, termo As Date, formato As InovarMais.Core.Shared.DownloadContentType, numHorasMinimoParaContarComoDia As Double, nomeAbreviado As Boolean, IncluirECT As Boolean)

        Dim impService As New InovarServices.EnsinoBasico.ImpressoesService
        Dim oAppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        ' Subjects of the class, in the order that matches the numbered T/H column pairs of the
        ' data table.
        Dim lDiscp As List(Of DTODisciplina) = (New TurmaServiceNovoLayout).DaListaDeDisciplinasNaTurma(pkTurma, False, True)
        If (IncluirECT) Then
            ' When ECT is included, an extra entry with key -9999 and name ECT is appended as the
            ' last subject.
            lDiscp.Add(New DTODisciplina(-9999, "ECT", "ECT", "ECT", 0, 0, 0, 0, "", 0, 0, ""))
        End If
        ' A blank subject, used only to pad the header to eleven names.
        Dim nlDiscp As New DTODisciplina(0, "", "", "", 0, 0, 0, 0, "", 0, 0, "")
        Dim numDisciplinasMaxima As Integer = 11

        ' The query runs before any padding, so the service receives only the real subjects plus
        ' the ECT entry when it is requested.
        Dim dt As DataTable = impService.ImprimirMapa084(lDiscp, pkTurma, inicio, termo, oAppHelper.Config.OrdenarPautaAlfabeticamente, numHorasMinimoParaContarComoDia, nomeAbreviado, Nothing, IncluirECT)

        ' With eleven or fewer subjects, one page is enough. For example, 8 subjects get 3 blank
        ' entries, so the header always has 11 names.
        If lDiscp.Count <= numDisciplinasMaxima Then
            For index As Integer = lDiscp.Count To numDisciplinasMaxima - 1
                lDiscp.Add(nlDiscp)
            Next
            ImprimeMapa_Telerik(lDiscp, dt, pkTurma, inicio, termo, formato, numHorasMinimoParaContarComoDia, nomeAbreviado)
            Exit Sub
        End If

        ' The page count is rounded up: 25 subjects give Ceiling(25/11) = 3 pages.
        For index As Integer = 1 To Math.Ceiling(lDiscp.Count / numDisciplinasMaxima)
            Dim lDiscp2 As New List(Of DTODisciplina)
            ' Each page works on its own copy, so removing and renaming columns leaves dt intact
            ' for the next page.
            Dim dt2 As DataTable = dt.Copy

            ' Number of subjects already printed on earlier pages: 0 on page 1, 11 on page 2 and
            ' 22 on page 3.
            Dim numDisciplinasADeslocar As Integer = (index - 1) * numDisciplinasMaxima

            ' Drops the T and H columns of the earlier pages; on page 2 this removes T1 to T11 and
            ' H1 to H11.
            For j As Integer = 1 To numDisciplinasADeslocar
                dt2.Columns.RemoveAt(dt2.Columns.IndexOf("T" & j))
                dt2.Columns.RemoveAt(dt2.Columns.IndexOf("H" & j))
            Next

            For j As Integer = 1 To numDisciplinasMaxima
                Dim pos As Integer = numDisciplinasADeslocar + j
                ' Past the end of the list, ElementAtOrDefault returns Nothing, so page 3 of 25
                ' subjects keeps only positions 23 to 25.
                Dim discp As DTODisciplina = lDiscp.ElementAtOrDefault(pos - 1)
                If dt2.Columns.IndexOf("T" & pos) >= 0 AndAlso discp IsNot Nothing Then
                    lDiscp2.Add(discp)
                    ' Renumbers the page's columns to start at 1, so on page 2 T12 becomes T1 and
                    ' H12 becomes H1, matching Disc1 in the header. Columns of later pages stay in
                    ' the copy under their original names.
                    If pos <> j Then
                        dt2.Columns("T" & pos).ColumnName = "T" & j
                        dt2.Columns("H" & pos).ColumnName = "H" & j
                    End If
                End If
            Next

            ' The last page may have fewer than eleven subjects, because lDiscp2 is not padded.
            ImprimeMapa_Telerik(lDiscp2, dt2, pkTurma, inicio, termo, formato, numHorasMinimoParaContarComoDia, nomeAbreviado)
        Next

    End Sub

    Private Sub ImprimeMapa_Telerik(lDiscp As List(Of DTODisciplina), dt As DataTable, pkTurma As Integer, dataInicio As Date, dataTermo As Date, formato As InovarMais.Core.Shared.DownloadContentType, numHorasMinimoParaContarComoDia As Double, nomeAbreviado As Boolean)

        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        ' A class with no rows adds no page.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim tService As New TurmaServiceNovoLayout
        ' Reads the CEF entry of the level dictionary returned for the class.
        Dim isCEF As Boolean = tService.VerificaAnoTurmaPelaTurma(pkTurma)(NivelEnsino.CEF)

        Dim imgService As New InovarServices.EnsinoBasico.ImagensService
        Dim oLogotipos As DTOLogotiposRelatoriosByte = imgService.DaLogotiposRelatoriosByte(1)

        Dim perFormula As New Relatorios.Alunos.EB084.Formula With {
            .AnoLetivo = oSessionHelper.AnoLectivo.Texto,
            .NomeTurma = (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaParaImpressao(pkTurma, True),
            .DataDeXaY = "De " & dataInicio.To_ddmmyyyy_ZeroPadded & " até " & dataTermo.To_ddmmyyyy_ZeroPadded
        }
        ' The European Social Fund footer logo appears only for CEF classes, and only when the
        ' logo settings loaded with id 1 enable it.
        If (isCEF AndAlso oLogotipos.LogotipoFundoSocialEuropeuNaImpressao) Then
            perFormula.ImagemRodape = oLogotipos.Logotipo_FundoSocialEuropeu.ToImage
        Else
            perFormula.ImagemRodape = Nothing
        End If

        Dim oReport As New Relatorios.Alunos.EB084.Relatorio(perFormula)

        oReport.AddSource(dt)

        Dim oUtilService As New InovarServices.GLOBAL_.UtilService
        Dim cabecalho As New Relatorios.Alunos.EB084.Formula.TempoHora

        Dim dictionary As New Dictionary(Of String, Object)
        ' Header keys Disc1 to DiscN take the short subject names in list order, so header
        ' position n names the subject whose columns are Tn and Hn.
        For index As Integer = 1 To lDiscp.Count
            dictionary("Disc{0}".FormatWith(index)) = lDiscp(index - 1).NomeReduzido
        Next

        oUtilService.SetValuesOfDictionaryTo(dictionary, cabecalho)

        oReport.SetCabecalhoDaTabela(cabecalho)
        oReport.SetToReport()

        ' Adds the page rather than publishing it, so all pages and classes end up in one output.
        AddPage(oReport, formato, False)
    End Sub

End Class
