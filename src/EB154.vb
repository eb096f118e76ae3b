' Builds the class discipline-monitoring report in one synchronous pass, with no options dialog
' and no background task. Print(send) stores the flag, Print() checks that a class is selected,
' and Print(idTurma) fills the header from the class services. It then loads three data sets from
' the EB154 printing service and publishes a PDF straight into _pdf.
Imports System.Web
Imports Relatorios.Alunos.EB154
Imports Telerik.Reporting
Imports Relatorios.Common
Imports Relatorios.Alunos

Public Class EB154
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private Class Report
        Inherits DTOReport

        Public Property IDTurma As Integer
    End Class

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB154")
        ButtonToolTip = "Monitorização Indisciplina"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' No education level is listed for this report.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim res = New Dictionary(Of ReportDataNeeded, Boolean)

            For Each nd In [Enum].GetValues(GetType(ReportDataNeeded))
                res(nd) = False
            Next

            ' Disciplina is requested here, but Print() validates only the class.
            res(ReportDataNeeded.Turma) = True
            res(ReportDataNeeded.Disciplina) = True

            Return res
        End Get
    End Property

    Private Sub Print()
        Dim mysession As SessionHelper = SessionHelper.GetFromSession()

        Dim idTurma = mysession.Report.FK_Turma

        If mysession.Report.FK_Turma = Nothing Then
            _pdf = Nothing
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' Goes straight to generation; the user is not asked for a format or a period.
        Print(idTurma)

    End Sub

    Private Sub Print(idTurma As Integer)
        Dim data As New DTOReport

        Dim ts As New InovarServices.EnsinoBasico.TurmaService
        ' A single service instance for the class supplies all three tables, so the header count
        ' and the third sub-report use the same AlunosEnvolvidos data.
        Dim relatoriosEB154 = New InovarServices.EnsinoBasico.Impressao.EB154(idTurma)

        ' The student count is the row count of AlunosEnvolvidos; for example, 5 rows give the
        ' text "5".
        Dim d As New Relatorios.Alunos.EB154.Construtor With {
            .Ano = ts.DaNomeAnoTurma(idTurma),
            .AnoLetivo = data.MySession.AnoLectivo.Texto,
            .Escola = data.MyApp.Escola.NomeImpressao,
            .IDRelatorio = NomeReduzidoRelatorio,
            .NumAlunosComOcorrenciasDisciplinares = relatoriosEB154.AlunosEnvolvidos.Rows.Count.ToString,
            .Observacoes = "",
             .Turma = ts.DaDesignacaoTurma(idTurma)
        }

        Using r = New Relatorios.Alunos.EB154.Relatorio(d)
            r.AddSource(relatoriosEB154.ProcessosDisciplinares)
            r.AddSub1Source(relatoriosEB154.PemasDisciplinares)
            r.AddSub2Source(relatoriosEB154.AlunosEnvolvidos)

            ' Called after all three sources are attached and before publishing.
            r.SetToReport()

            ' Published inside the Using block while r is still alive; the content type and
            ' extension are fixed to Highpdf and ".pdf".
            _pdf = PublishWithFileName(r, _send, InovarMais.Core.[Shared].DownloadContentType.Highpdf, ".pdf", NomeReduzidoRelatorio)
        End Using

    End Sub

End Class
