' Produces a final class grade sheet PDF for one class or for each class in the session list.
' Print refuses to start when no class is selected at all. StartPrinting hands MyData to
' StartAsyncTask, which runs StartPrintTask in the background and then calls DoFinalWork.
' StartPrintTask records any failure in _DescricaoErro, which is shared state that DoFinalWork
' reads to choose between showing the error and publishing the accumulated pages.
Imports InovarMais.Core.Extensions.Data

Public Class EB133
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf() As Byte
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Written by the background task and read by DoFinalWork; an empty string means success.
    ''' </summary>
    Dim _DescricaoErro As String = ""

#Region " SetOptions, .. "
    Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB133")
        Me.ButtonToolTip = "Pauta Final de Turma (1º Ciclo)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.PrimeiroCiclo}
        End Get
    End Property

    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each t In [Enum].GetValues(GetType(ReportDataNeeded))
                dic.Item(CType(t, ReportDataNeeded)) = False
            Next
            ' Both the single class and the class list are requested, because Print and
            ' StartPrintTask accept either.
            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Turmas) = True
            Return dic
        End Get
    End Property

#End Region

#Region " MyData "
    Private Class MyData
        Inherits DTOReport

        Property PK_Turma As Integer
        ReadOnly Property Turmas As Dictionary(Of Integer, String)

        Public Sub New(pkTurma As Integer, turmas As Dictionary(Of Integer, String))
            Me.PK_Turma = pkTurma
            Me.Turmas = turmas
        End Sub

    End Class
#End Region

#Region " Print "
    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession()
        ' Blocks only when both are missing; a list with entries is used even when FK_Turma is 0.
        If sh.Report.Turmas.Count = 0 AndAlso sh.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        StartPrinting()
    End Sub

    Private Sub StartPrinting()
        Dim sh = SessionHelper.GetFromSession

        Dim param As New MyData(sh.Report.FK_Turma, sh.Report.Turmas)

        ' DoFinalWork is registered as the completion step, so publishing happens only after
        ' StartPrintTask marks the task finished.
        Me.StartAsyncTask(AddressOf StartPrintTask, param, AddressOf DoFinalWork, 300, "", Nothing)

    End Sub
#End Region

#Region " StartPrintTask "
    Private Sub StartPrintTask(param As MyData)
        ' Cleared first so that a failure from an earlier run cannot block publishing in this one.
        _DescricaoErro = ""
        ' An exception stops the remaining classes. Pages already added are discarded later by
        ' DoFinalWork.
        Try

            If param.Turmas.Count = 0 Then
                GenerateReport(param)
            Else
                For Each x In param.Turmas
                    param.PK_Turma = x.Key
                    GenerateReport(param)
                Next
            End If

        Catch ex As Exception
            _DescricaoErro = UtilsNewLayout.BuilStackTraceString(ex)
        Finally
            ' Runs on success and on failure, so the completion step is always triggered.
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub

    Private Sub DoFinalWork()
        ' On error, any partial pages are cleared and PDF is left as Nothing before the stack
        ' trace is shown.
        If _DescricaoErro <> "" Then
            _pdf = Nothing
            ClearPages()
            UtilsNewLayout.ShowStackTracePopUp(_DescricaoErro)
            Exit Sub
        End If
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        ' The wait cursor covers only the publish call and is reset afterwards.
        _pdf = PublishWithFileName(Me._send, InovarMais.Core.Shared.DownloadContentType.Pdf, ".pdf", NomeReduzidoRelatorio, False)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub


    Private Sub GenerateReport(param As MyData)

        Using ds = (New InovarServices.EnsinoBasico.ImpressoesService).GetMapaEB133(param.PK_Turma, param.MyApp.Config.OrdenarPautaAlfabeticamente, param.MyApp.Config.NumPautaTurmaProcesso)

            ' A class without rows adds no page and does not stop the other classes.
            If ds.HasRows = False Then
                Exit Sub
            End If

            Dim nomeTurma = (New InovarServices.EnsinoBasico.TurmaService).DaNomeTurmaParaImpressao(param.PK_Turma, True)

            Using rpt As New Relatorios.Alunos.EB133.Relatorio

                Dim formulas = ds.ToTypedList(Of Relatorios.Alunos.EB133.Formula)()

                ' The school year comes from the session and the printable class name from the
                ' service; each class gets its own page.
                rpt.SetToReport(formulas, param.MySession.AnoLectivo.Texto, nomeTurma)

                Me.AddPage(rpt, InovarMais.Core.Shared.DownloadContentType.Pdf, False)

            End Using

        End Using

    End Sub

#End Region

End Class
