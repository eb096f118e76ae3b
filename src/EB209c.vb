' Builds a per-class report of DL54 accommodation measures, counting distinct students for each
' subject. The public Print validates the class selection and opens the pre-print dialog. The
' dialog calls back the private Print(conf) with the chosen format and classes, which resolves the
' class list and hands it to a background task running PrintMassiveData, with SendReport passed as
' its callback. For each class with accommodations, GenerateRpts splits the subjects into pages of
' at most 15 columns, and GenerateRpt fills each page's header and grouped rows using FillTotais.
' Shared state: _send is set by Print(send), _tipo by Print(conf) and read later by GenerateRpts
' and SendReport, and _pdf is filled by SendReport.
Imports DL54
Imports i9.Services.Reports
Imports i9.Services.Reports.Enums
Imports i9.i9AppConstants
Imports Telerik.Reporting
Imports InovarMais.Core.Shared
Imports InovarServices.GLOBAL_

Public Class EB209c
    Inherits ButtonTelerik
    Implements IAmReportButton

#Region "Variables/Constructor"

    ''' <summary>
    ''' Defaults to True, so a plain button click goes through the parameterless Print with
    ''' publishing on; Print(send) overrides it before the flow starts.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    ''' <summary>
    ''' Assigned in Print(conf) before the background task starts, so the page format used by
    ''' AddPage and the publish format stay the same.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _isProfissional As Boolean
    ''' <summary>
    ''' When True, classes are picked in the pre-print dialog instead of being required from the
    ''' session beforehand.
    ''' </summary>
    Private _mostraPrePrintTurmas As Boolean

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(isProfissional As Boolean, Optional ComPrePrintTurmas As Boolean = False)
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB209c")
        ButtonToolTip = "DL 54: Submedidas (turma)"
        _isProfissional = isProfissional
        _mostraPrePrintTurmas = ComPrePrintTurmas
        SetActionToPrintClick(AddressOf Print)
    End Sub

#End Region

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(val) = False
            Next
            ' With the dialog's class picker enabled, the session's current class and class list
            ' are not requested.
            ret(ReportDataNeeded.Turma) = Not _mostraPrePrintTurmas
            ret(ReportDataNeeded.Turmas) = Not _mostraPrePrintTurmas
            Return ret
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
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


    ''' <summary>
    ''' Only stores the flag and starts the normal flow; SendReport reads _send once the pages have
    ''' been built.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()

    End Sub

    ''' <summary>
    ''' Imprime o relatorio
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Print()
        Dim lHelp = SessionHelper.GetFromSession()
        ' Without the class picker, the session must already hold either a current class or a list
        ' of classes; otherwise the user is warned and nothing opens.
        If Not _mostraPrePrintTurmas AndAlso lHelp.Report.FK_Turma = 0 AndAlso lHelp.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        If _mostraPrePrintTurmas Then
            ' AddressOf Print binds to the private Print(conf) overload that matches the dialog's
            ' callback signature, so the dialog drives the actual generation.
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.EscolheTurmas, PrePrint.Opcao.PDF_DOC_Excel)
        Else
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
        End If

    End Sub

    Private Sub Print(conf As PrePrintDTO)

        Dim lSessionHelper = SessionHelper.GetFromSession()
        Dim lApplicationHelper = ApplicationHelper.GetFromApplication()
        _tipo = conf.Formato

        Dim data As New MyData With {
           .AnoLetivo = lSessionHelper.AnoLectivo.Inteiro,
           .AnoLetivoTexto = lSessionHelper.AnoLectivo.Texto,
           .IDRelatorio = ButtonText
        }

        ' Classes picked in the pre-print dialog take precedence. Otherwise the session's
        ' current class is printed, or without one the session's list of classes.
        If conf.TurmasEscolhidas.Any Then
            ' Classes from the dialog carry their own teaching modality, so one print run can mix
            ' both modalities.
            data.Turmas = conf.TurmasEscolhidas.Select(Function(x) New MyData.Turma With {
                .Modalidade = x.ModalidadeEnsino_,
                .Id = x.PK_Turma,
                .Nome = x.NomeTurmaComNomeAnoEscolar
            }).ToList
        ElseIf lSessionHelper.Report.FK_Turma = 0 Then
            ' Session list entries give the id as Key and the name as Value; every one gets the
            ' modality chosen by the constructor flag.
            data.Turmas = lSessionHelper.Report.Turmas.Select(Function(x) New MyData.Turma With {.Modalidade = If(_isProfissional, InovarServices.ModalidadeDeEnsino.Profissional, InovarServices.ModalidadeDeEnsino.EnsinoBasico), .Id = x.Key, .Nome = x.Value}).ToList
        ElseIf _isProfissional Then
            Dim xnomeTurma As String = (New InovarProfissionalDAL.DAL.TurmaService()).DaNomeDaTurma(lSessionHelper.Report.FK_Turma, lApplicationHelper.Config_profissional.AnoCurricular123)
            data.Turmas = New List(Of MyData.Turma) From {New MyData.Turma With {.Modalidade = InovarServices.ModalidadeDeEnsino.Profissional, .Id = lSessionHelper.Report.FK_Turma, .Nome = xnomeTurma}}
        Else
            Dim xnomeTurma As String = (New InovarServices.EnsinoBasico.TurmaService()).DaNomeTurmaComAno(lSessionHelper.Report.FK_Turma, " ", "")
            data.Turmas = New List(Of MyData.Turma) From {New MyData.Turma With {.Modalidade = InovarServices.ModalidadeDeEnsino.EnsinoBasico, .Id = lSessionHelper.Report.FK_Turma, .Nome = xnomeTurma}}
        End If

        ' Runs PrintMassiveData on data in the background and passes SendReport as the callback
        ' that publishes the pages it added.
        Dim myTsk As New ASyncTask(300, "", Nothing)
        myTsk.Run(AddressOf PrintMassiveData, data, AddressOf SendReport)
    End Sub

    Private Sub PrintMassiveData(param As Object)
        Dim data As MyData = CType(param, MyData)
        For Each xTurma In data.Turmas
            GenerateRpts(data, xTurma.Modalidade, xTurma.Id, xTurma.Nome)
        Next
    End Sub

    Private Sub SendReport()
        ' Publishes the pages added during generation in the chosen format; the result is kept in
        ' _pdf and exposed through PDF.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

    Private Sub GenerateRpts(conf As MyData, modalidade As InovarServices.ModalidadeDeEnsino, idTurma As Integer, nomeTurma As String)
        Dim appItem = UtilService.GetAppItemFromModalidade(modalidade)

        Dim ldisciplinas = DL54_Service_PorAplicacao.GetDisciplinasTurma(appItem, idTurma)
        Dim lAcomodacoes = DL54_AcomodacoesAlunoService.GetAcomodacoesTurma(appItem, idTurma)

        ' A class with no accommodations contributes no page at all.
        If lAcomodacoes.Any Then
            Dim ctr As New Relatorios.Alunos.EB209c.Construtor With {
                    .AnoLetivo = conf.AnoLetivoTexto,
                    .Turma = nomeTurma,
                    .IDRelatorio = conf.IDRelatorio
                }
            Dim max As Integer = 15
            Dim nDisciplinas = ldisciplinas.Count
            ' Pages subjects in blocks of 15: with 32 subjects i takes 0, 15 and 30, giving pages
            ' of 15, 15 and 2 columns. With 0 subjects Math.Max still allows one pass at i = 0,
            ' producing one page with no subject columns.
            For i = 0 To Math.Max(nDisciplinas - 1, 0) Step max
                ' The Using block disposes each report right after AddPage, so AddPage must have
                ' finished with it before returning.
                Using rep = GenerateRpt(ldisciplinas.Skip(i).Take(max).ToList, lAcomodacoes, ctr)
                    AddPage(rep, _tipo, False)
                End Using
            Next
        End If

    End Sub

    Private Function GenerateRpt(ldisciplinas As List(Of DL54_DisciplinaComNome), acomodacoes As List(Of AcomodacoesAlunosDisciplinas), ctr As Relatorios.Alunos.EB209c.Construtor) As Telerik.Reporting.Report

        Dim _UtilService As New UtilService

        Dim cabecalho As New Relatorios.Alunos.EB209c.Cabecalho
        Dim dicCab As New Dictionary(Of String, Object)
        Dim nDisciplinas = ldisciplinas.Count

        ' Header fields are set by name, Disciplina1 to DisciplinaN, in list order; the caller
        ' keeps N at 15 or below.
        For i As Integer = 1 To nDisciplinas
            dicCab("Disciplina" & i) = ldisciplinas.Item(i - 1).NomeReduzido
        Next
        _UtilService.SetValuesOfDictionaryTo(dicCab, cabecalho)

        Dim lDados As New Relatorios.Alunos.EB209c.Dados

        Dim totalByAcomodacao As New Dictionary(Of String, Relatorios.Alunos.EB209c.Totais)

        ' Measures are ordered by OrdemMedida and grouped by NomeMedida; each category inside a
        ' measure becomes one DadosAcomodacoes block.
        For Each itAc In acomodacoes.OrderBy(Function(x) x.OrdemMedida).GroupBy(Function(x) x.NomeMedida)

            Dim key = itAc.Key

            For Each itc In itAc.OrderBy(Function(x) x.Acomodacao.Categoria.Ordem).GroupBy(Function(x) x.Acomodacao.Categoria.Ordem)
                Dim da As New Relatorios.Alunos.EB209c.DadosAcomodacoes
                da.GrupoMedida = key
                ' Categories are grouped by Ordem, so the description comes from the first item,
                ' and categories sharing an Ordem would be merged.
                da.Grupo = itc.First.Acomodacao.Categoria.Descricao
                da.Acomodacoes = New List(Of Relatorios.Alunos.EB209c.Acomodacao)

                For Each item In From x In itc Order By x.Acomodacao.Ordem
                    Dim acomodacao As New Relatorios.Alunos.EB209c.Acomodacao
                    ' Per-accommodation cells are blank when zero (emptyIfZero True), while the
                    ' category, measure and overall totals show 0.
                    acomodacao.TotaisDisciplinas = FillTotais(ldisciplinas, item.DisciplinaAlunos, True)
                    acomodacao.Acomodacao = item.Acomodacao.Descricao
                    da.Acomodacoes.Add(acomodacao)
                Next

                da.TotaisAgrupados = FillTotais(ldisciplinas, itc.SelectMany(Function(x) x.DisciplinaAlunos), False)
                lDados.Dados.Add(da)
            Next
            ' The per-measure totals are keyed by measure name and passed to the report alongside
            ' the rows.
            totalByAcomodacao(key) = FillTotais(ldisciplinas, itAc.SelectMany(Function(x) x.DisciplinaAlunos), False)
        Next

        ' Grand total over every accommodation in the class, so a student with several
        ' accommodations is counted once.
        lDados.TotaisAgrupados = FillTotais(ldisciplinas, acomodacoes.SelectMany(Function(x) x.DisciplinaAlunos), False)

        Dim rpt As New Relatorios.Alunos.EB209c(ctr)
        rpt.setToCabecalho(cabecalho)
        rpt.setToReport(lDados, totalByAcomodacao)

        Return rpt
    End Function

    Private Function FillTotais(ldisciplinas As List(Of DL54_DisciplinaComNome), disciplinasAlunos As IEnumerable(Of DL54_DisciplinaIdsAlunos), emptyIfZero As Boolean) As Relatorios.Alunos.EB209c.Totais
        Dim _UtilService As New UtilService
        Dim total As New Relatorios.Alunos.EB209c.Totais
        ' Total counts distinct student ids across all subjects: subjects A {1,2} and B {2,3} give
        ' Total 3, while each subject column shows 2.
        total.Total = GetTotalDistinct(disciplinasAlunos)
        Dim dic As New Dictionary(Of String, Object)

        Dim nDisciplinas = ldisciplinas.Count
        For i = 1 To nDisciplinas
            Dim disc = ldisciplinas.Item(i - 1)
            Dim totalDisiplina = GetTotalDistinctByDisciplina(disciplinasAlunos, disc)
            ' Keys TotalAlunosDisciplinaN line up with the header's DisciplinaN positions for the
            ' same page.
            dic("TotalAlunosDisciplina" & i) = If((totalDisiplina = 0 AndAlso emptyIfZero), "", totalDisiplina)
        Next
        _UtilService.SetValuesOfDictionaryTo(dic, total)
        Return total
    End Function

    Private Function GetTotalDistinct(source As IEnumerable(Of DL54_DisciplinaIdsAlunos)) As Integer
        Return source _
            .SelectMany(Function(x) x.IdsAlunos) _
            .Distinct() _
            .Count
    End Function

    Private Function GetTotalDistinctByDisciplina(source As IEnumerable(Of DL54_DisciplinaIdsAlunos), discip As DL54_DisciplinaComNome) As Integer
        ' Keeps only the entries whose subject matches through IsEqual, then counts their distinct
        ' students.
        Return GetTotalDistinct(source.Where(Function(x) x.IsEqual(discip.Disciplina)))
    End Function

    Private Class MyData

        Public Property Turmas As List(Of Turma)
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property IDRelatorio As String

        Public Class Turma
            Public Property Id As Integer
            Public Property Nome As String
            Public Property Modalidade As InovarServices.ModalidadeDeEnsino
        End Class
    End Class


End Class
