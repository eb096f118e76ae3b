' Lists, class by class, the students outside compulsory schooling within a one-year window. Print
' reads the session's class selection and builds one report per chosen class through
' Print(pkTurma). It adds each report as a page and then publishes all pages once into _pdf.
' NeededData asks for both Turma and Turmas, so the caller can supply one class or a set of
' classes.
Imports Gizmox.WebGUI.Common.Resources
Imports InovarDal
Imports InovarDal.GLOBAL_
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos
Imports ICSharpCode.SharpZipLib.Tar
Imports InovarMais.Core.Extensions.Dates
Imports InovarMais.Core.Extensions.Data
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Shared

Public Class EB106
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB106")
        ButtonToolTip = "Relação De Alunos Fora Da Escolaridade Obrigatória"

        SetActionToPrintClick(AddressOf Print)
    End Sub
    Private _send As Boolean = True
    Private _pdf As Byte()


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
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData As Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' All ReportDataNeeded flags start as False; only Turma and Turmas are switched on
            ' below.
            Dim l = New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim enumerator = [Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            While enumerator.MoveNext
                Dim item = enumerator.Current
                l(item) = False
            End While
            l(ReportDataNeeded.Turma) = True
            l(ReportDataNeeded.Turmas) = True
            Return l
        End Get
    End Property
    Private Sub Print()
        Dim args = SessionHelper.GetFromSession()
        ' The report is refused only when both the single class and the class set are empty.
        If args.Report.FK_Turma = 0 AndAlso args.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        Me.Cursor = Cursors.WaitCursor
        ' With exactly one entry in Turmas, FK_Turma is printed rather than that entry when it is set.
        If args.Report.Turmas.Count > 1 OrElse args.Report.FK_Turma = 0 Then
            ' Each Turmas key is used as a class id. This branch also covers FK_Turma being 0 with
            ' exactly one entry in Turmas.
            For Each st In args.Report.Turmas
                AddPage(Print(st.Key), DownloadContentType.PDF, False)
            Next
        Else
            AddPage(Print(args.Report.FK_Turma), DownloadContentType.PDF, False)
        End If
        ' Runs once after every class page has been added, so the PDF keeps the order in which the
        ' pages were added.
        _pdf = PublishWithFileName(_send, DownloadContentType.PDF, ".pdf", NomeReduzidoRelatorio, False)
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Builds one class's page. The header comes from the class, its school year and its level, and
    ''' the rows come from ImprimeMapa106 for the date window.
    ''' </summary>
    Private Function Print(pkTurma As Integer) As Telerik.Reporting.IReportDocument
        Dim t = New Turma(pkTurma)
        Dim a = New NomeAnoEscolar(t.Fk_Ano)
        Dim nv = New InovarDal.DALMISI.NivelEnsino(a.Fk_NivelEnsino)
        Dim c = New CurriculosService().DaCursoDaTurma(pkTurma)
        ' The window runs from 15 September of the class's school year to 15 September of the
        ' next. For example, AnoLectivo 2021 gives 15/09/2021 to 15/09/2022, and both dates are
        ' also printed.
        Dim data1 = New Date(t.AnoLectivo, 9, 15)
        Dim data2 = New Date(t.AnoLectivo + 1, 9, 15)
        Dim dt = New ImpressoesService().ImprimeMapa106(pkTurma, data1, data2)
        ' Alunos is the row count as text, and AnoLetivo comes from the session rather than from
        ' the class.
        Dim cons As New Relatorios.Alunos.EB106.Construtor With {
            .Alunos = CStr(dt.Rows.Count),
            .Ano = a.NomeExtensoParaTurma,
            .AnoLetivo = SessionHelper.GetFromSession().AnoLectivo.Texto,
            .CicloEnsino = nv.Designacao,
            .FKciclo = nv.Designacao,
            .IDRelatorio = NomeReduzidoRelatorio,
            .NomeEscola = ApplicationHelper.GetFromApplication().Escola.NomeImpressao,
            .Turma = t.Designacao
        }
        Dim r = New Relatorios.Alunos.EB106.Relatorio(cons)
        Dim disciplinas = dt.ToTypedList(Of Relatorios.Alunos.EB106.Formula.Dados)
        Dim f1 As Relatorios.Alunos.EB106.Formula = New Relatorios.Alunos.EB106.Formula() With {
            .Data1 = data1.To_ddmmyyyy_ZeroPadded,
            .Data2 = data2.To_ddmmyyyy_ZeroPadded,
            .Lista = disciplinas
        }
        r.SetToReport(f1)
        ' The table is disposed once its rows are copied into the typed list. The report itself is
        ' returned undisposed because the caller adds it as a page.
        dt.Dispose()
        Return r
    End Function
End Class
