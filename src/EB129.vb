' Prints EB129 once per selected turma and merges the pages into one published file. Print checks
' the session selection, Imprime picks the turma ids, and GetPDF fills one report per turma and
' appends it with AddPage. Only after the loop does the PublishWithFileName call without a report
' publish the gathered pages into _pdf. NeededData asks for Turma and Turmas, and NiveisEnsino
' limits the button to CEF, PCA and Secundário.
Imports Relatorios.Alunos.EB129
Imports InovarDal
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico
Public Class EB129
    Inherits ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf() As Byte
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB129")
        Me.ButtonToolTip = "Relação de alunos em estágio"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub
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
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CEF, NivelEnsino.PCA, NivelEnsino.Secundário}
        End Get
    End Property
    ''' <summary>
    ''' Quais os dados necessários a recolher
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim load As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                load(item) = False
            Next
            ' All values start False from the loop; only these two are then requested, matching
            ' the session fields that Print and Imprime read.
            load(ReportDataNeeded.Turma) = True
            load(ReportDataNeeded.Turmas) = True
            Return load
        End Get
    End Property


    Private Sub Print()
        Dim sessao = SessionHelper.GetFromSession
        ' Printing needs either a single FK_Turma or at least one entry in Turmas; with both empty
        ' it warns and stops before the cursor changes, so no reset is needed.
        If sessao.Report.FK_Turma = 0 AndAlso sessao.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
        Imprime()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Imprime
    ''' </summary>
    Private Sub Imprime()
        Dim sessao = SessionHelper.GetFromSession

        ' A non-empty Turmas wins and FK_Turma is ignored; each key is taken as a turma id.
        ' Example: keys 12 and 15, where 15 has no rows, give a file with only turma 12's page.
        If sessao.Report.Turmas.Count > 0 Then
            ' Tem que fazer para várias turmas:
            For Each keyPair In sessao.Report.Turmas
                GetPDF(keyPair.Key)
            Next keyPair
        Else
            GetPDF(sessao.Report.FK_Turma)
        End If

        ' Publishing after the loop puts every page added by GetPDF into a single file; if no
        ' turma had rows, no page was added before this call.
        Me._pdf = PublishWithFileName(Me._send, [Shared].DownloadContentType.PDF_FILE, ".pdf", Me.NomeReduzidoRelatorio, False)

    End Sub
    Private Sub GetPDF(pkTurma As Integer)
        Using datatable = (New InovarServices.EnsinoBasico.ImpressoesService).GetMapaEB129(pkTurma)
            ' A turma without rows adds no page and raises no warning, so it is skipped silently.
            If Not datatable.HasRows Then
                Exit Sub
            End If
            Dim turmaService As New InovarServices.EnsinoBasico.TurmaService
            Using Report As New Global.Relatorios.Alunos.EB129.Relatorio
                Dim formula As New Formula
                formula.Ano = turmaService.DaNomeAnoTurma(pkTurma)
                formula.AnoLetivo = SessionHelper.GetFromSession.AnoLectivo.Texto
                formula.IDRelatorio = NomeReduzidoRelatorio
                formula.Turma = turmaService.DaDesignacaoTurma(pkTurma)
                formula.ListaDados = datatable.ToTypedList(Of Formula.Dados)()

                Report.SetToReport(formula)
                Me.AddPage(Report, [Shared].DownloadContentType.PDF_FILE, False)
            End Using
        End Using
    End Sub
End Class
