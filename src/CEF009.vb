' Builds the attendance report for a student's work placements as one PDF with a page per
' placement. The parameterless Print checks the session's report selection and calls Imprime.
' Imprime fetches the rows, groups them by placement and adds one report page per group. It then
' publishes all pages together. Print(send) stores the delivery mode in _send before printing, and
' PDF exposes the resulting bytes.
Imports Relatorios.Alunos.CEF009
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico

Public Class CEF009
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Clicks run the parameterless Print, so a click uses whatever _send currently holds.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "CEF009")
        ButtonToolTip = "Estágio em Contexto De Trabalho - Assiduidade"
        SetActionToPrintClick(New Action(AddressOf Print))
    End Sub


    ''' <summary>
    ''' Starts True; Print(send) overwrites it, and the value stays for later clicks.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays at its previous value when printing stops early for a missing selection or no rows.
    ''' </summary>
    Private _pdf() As Byte
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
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
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property


    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.ProfissionalOuTecnologico}
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every enum member gets an explicit False first, so callers can index any member
            ' without a missing key.
            For Each dn In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(dn) = False
            Next
            ret(ReportDataNeeded.Turma) = True
            Return ret
        End Get
    End Property
    Private Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession
        ' A zero key means nothing is selected; the class is checked before the student, so only
        ' the first missing one is reported.
        If s.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        If s.Report.FK_MatriculaAlunoECT = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        Cursor = Cursors.WaitCursor
        Imprime(s.Report.FK_MatriculaAlunoECT, s.Report.FK_Turma, s.Report.FK_Aluno)
        Cursor = Cursors.Default


    End Sub


    Private Sub Imprime(pkMatriculaAlunoECT As Integer, pkTurma As Integer, idAluno As Integer)

        ' The rows are looked up by student id; pkTurma is used only for the class name printed in
        ' each header.
        Using dt As DataTable = New ImpressaoCEFService().GetMapaCEF009(idAluno)
            ' With no rows, only a warning is shown and nothing is published.
            If dt.Rows.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoExistemRegistosParaImprimir)
                Return
            End If

            Dim dto As New DTOReport


            Dim formulas As List(Of Formula) = dt.ToTypedList(Of Formula)

            Dim q = formulas.GroupBy(Function(x) x.FK_MatriculaAlunoCEFECT)

            ' Each key maps to the rows with that placement key, e.g. keys 5, 5, 7 give 5 with two
            ' rows and 7 with one row.
            Dim d = q.ToDictionary(Function(x) x.Key, Function(y) formulas.Where(Function(k) k.FK_MatriculaAlunoCEFECT = y.Key))


            ' Each placement produces its own page, with the header rebuilt for that placement's
            ' student and company.
            For Each itme In d

                Dim dadosRelatorio As New Construtor With {.AnoLetivo = dto.MySession.AnoLectivo.Texto, .IDRelatorio = Me.NomeReduzidoRelatorio, .Turma = New TurmaService().DaNomeTurmaComAno(pkTurma, True)}

                dadosRelatorio.NomeAluno = New ECTService().Get_NomeAlunoFromPKMatriculaECT(itme.Key)
                dadosRelatorio.NomeEmpresa = New InovarProfissionalDAL.DAL.EmpresaService().DaNomeEmpresaPelaMatriculaAlunoCEFECT(itme.Key)

                Dim rpt As New Global.Relatorios.Alunos.CEF009.Relatorio(dadosRelatorio)


                rpt.AddSource(d(itme.Key))
                rpt.SetToReport()
                AddPage(rpt, DownloadContentType.Pdf, False)
            Next

        End Using


        ' Runs once after the loop, so all accumulated pages are published as a single PDF named
        ' after the short report name.
        _pdf = Me.PublishWithFileName(_send, DownloadContentType.Pdf, ".pdf", Me.NomeReduzidoRelatorio, False)

    End Sub

End Class
