' Produces a report of hours taught, one page per class over a chosen date range, merged into one
' PDF. Print requires a class or a class list in the session report and opens the pre-print dialog
' with only the date-range option. Its callback, DatasEscolhidas, runs ImprimeMapa for each class,
' and each ImprimeMapa call appends a page through AddPage. After the loop, the accumulated pages
' are published together under the short report name.
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions.Data
Imports System.IO
Imports InovarMais.Core.Extensions.Dates

Public Class EB083
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB083")
        ButtonToolTip = "Relação de horas lecionadas por docentes"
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
            ' Lists seven teaching levels, from pre-school through secondary, including CEF and
            ' professional courses.
            Return {InovarServices.EnsinoBasico.NivelEnsino.PreEscolar,
                    InovarServices.EnsinoBasico.NivelEnsino.PrimeiroCiclo,
                    InovarServices.EnsinoBasico.NivelEnsino.SegundoCiclo,
                    InovarServices.EnsinoBasico.NivelEnsino.TerceiroCiclo,
                    InovarServices.EnsinoBasico.NivelEnsino.CEF,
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
            ' Both the single class and the class list are requested, matching the two selection
            ' paths in DatasEscolhidas.
            list(ReportDataNeeded.Turma) = True
            list(ReportDataNeeded.Turmas) = True
            Return list
        End Get
    End Property

    Private Sub Print()
        Dim oSessionHelper As SessionHelper = SessionHelper.GetFromSession
        ' Stops only when neither a single class nor any class in the list is selected.
        If oSessionHelper.Report.FK_Turma = 0 AndAlso oSessionHelper.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrePrint.Open(AddressOf DatasEscolhidas,
                      PrePrint.Opcao.DataInicio_DataTermo)
    End Sub

    Private Sub DatasEscolhidas(ByVal data As PrePrintDTO)
        'Diálogo de selecção de datas
        Dim oDataInicio As Date = data.DataInicio
        Dim oDataTermo As Date = data.DataTermo

        Dim oList As New List(Of Stream)

        Dim oSHelper As SessionHelper = SessionHelper.GetFromSession

        ' A non-empty class list takes priority. FK_Turma is used only when the list is empty, so
        ' when both are set only the listed classes are printed.
        If oSHelper.Report.Turmas.Count > 0 Then
            For Each kvp As KeyValuePair(Of Integer, String) In oSHelper.Report.Turmas
                ImprimeMapa(kvp.Key,
                    oDataInicio,
                    oDataTermo)
            Next
        Else
            ImprimeMapa(oSHelper.Report.FK_Turma,
                oDataInicio,
                oDataTermo)
        End If

        ' Publishes every page that ImprimeMapa added as one PDF. Classes whose query returned no
        ' rows contributed no page.
        PublishWithFileName(_send, InovarMais.Core.Shared.DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
        ' Cleared after publishing, so PDF returns Nothing once this run ends.
        _pdf = Nothing
    End Sub

    Private Sub ImprimeMapa(ByVal pkTurma As Integer,
                           ByVal dataInicio As Date,
                           ByVal dataTermo As Date)

        Dim oService As New InovarServices.EnsinoBasico.ImpressoesService
        Dim dt = oService.ImprimirMapa083(pkTurma, dataInicio, dataTermo)

        ' A class with no rows for the range adds no page and is skipped without a warning, so the
        ' other classes still print.
        If dt.Rows.Count = 0 Then Exit Sub

        Dim oTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim nomeTurma As String = oTurma.DaNomeTurmaParaImpressao(pkTurma, True)
        Dim oAppHelper As ApplicationHelper = ApplicationHelper.GetFromApplication

        Dim oConstrutor As New Relatorios.Alunos.EB083.Construtor() With {
            .AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto,
            .DataXaY = "De " & dataInicio.To_ddmmyyyy_ZeroPadded & " Até " & dataTermo.To_ddmmyyyy_ZeroPadded,
            .IDRelatorio = NomeReduzidoRelatorio,
            .Turma = nomeTurma
        }

        Dim oReport As New Relatorios.Alunos.EB083(oConstrutor)

        Dim list = dt.ToTypedList(Of Relatorios.Alunos.EB083.Formula)

        oReport.AddSource(list)

        ' Adds the page to the pending output instead of publishing it, so the caller can combine
        ' all classes into one file.
        AddPage(oReport, InovarMais.Core.Shared.DownloadContentType.PDF, False)

        dt.Dispose()
    End Sub

End Class
