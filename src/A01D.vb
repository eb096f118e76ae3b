' Builds a periodic grade-proposal sheet for one or more classes, showing each student's criteria
' proposal, teacher proposal and period grade per discipline. Print checks that a class is
' selected and that the period dates exist, then opens PrePrint with Imprime as its callback.
' Imprime runs GenerateReports for each class, which splits the disciplines into pages of eight
' columns. Each page is filled by GenerateReport and added with AddPage, and one
' PublishWithFileName call then produces the output from all accumulated pages. The chosen format
' and period are kept in fields between these calls.
#Region " Imports "

Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports Relatorios.Alunos.A01D
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Shared
Imports System.Data
Imports System.Linq
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.GLOBAL_

#End Region

Public Class A01D
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName in Imprime; it stays True unless Print(send) sets it before
    ''' starting the normal flow.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by PublishWithFileName after the last Imprime run and stays Nothing
    ''' until a report has been produced.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Both values are captured from the PrePrint choices in Imprime and read later by
    ''' GenerateReports, GenerateReport and AddPage, so they must be set before any page is
    ''' generated.
    ''' </summary>
    Private _tipo As DownloadContentType
    Private _periodo As Integer

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "A01D")
        ButtonToolTip = "Pauta de propostas periódica (critérios de avaliação e professor, e inclui nota de final de período)"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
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

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim retval As New Dictionary(Of ReportDataNeeded, Boolean)

            ' Gives every ReportDataNeeded member an entry set to False, then switches on only the
            ' single-class and multi-class selections.
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                retval(item) = False
            Next

            retval(ReportDataNeeded.Turma) = True
            retval(ReportDataNeeded.Turmas) = True ' user can check many turmas

            Return retval
        End Get
    End Property
    Private Sub Print()
        Dim session = SessionHelper.GetFromSession

        ' Printing needs either a single class key or at least one class in the multi-selection.
        If session.Report.FK_Turma = 0 AndAlso session.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        Dim datasPeriodos = UtilsNewLayout.DaListaDatasPeriodos
        ' The period date list must hold at least six entries; the same list is later passed to
        ' GetDatasSemestresOuPeriodos and ImprimirMapaA01C.
        If datasPeriodos.Count < 6 Then
            MyMsg.W("Não é possível recalcular as propostas de nota dos critérios de avaliação porque as datas dos períodos não estão definidas")
            Return
        End If

        ' Decides whether PrePrint offers the Momentos choice or the Periodo choice.
        _usaSemestres = EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(session.AnoLectivo.Inteiro)

        'dão as 2 opções possíveis para o form PrePrint.
        PrePrint.Open(AddressOf Imprime, {If(_usaSemestres, PrePrint.Opcao.Momentos, PrePrint.Opcao.Periodo), PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.NomeAlunoAbreviado})
    End Sub

    Private _usaSemestres As Boolean
    ''' <summary>
    ''' Callback from PrePrint. Each multi-selected class, or the single FK_Turma when none is
    ''' multi-selected, adds its pages here before they are all published together.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        _tipo = data.Formato
        _periodo = data.Periodo

        Dim s = SessionHelper.GetFromSession

        If s.Report.Turmas.Count > 0 Then
            For Each t In s.Report.Turmas
                GenerateReports(t.Key, data.NomeAbreviado, _periodo)
            Next
        Else
            GenerateReports(s.Report.FK_Turma, data.NomeAbreviado, _periodo)
        End If

        _pdf = Me.PublishWithFileName(_send, _tipo, "", Me.NomeReduzidoRelatorio, False)
    End Sub
    ''' <summary>
    ''' Create a report for each 8 disciplinas
    ''' </summary>
    Private Sub GenerateReports(pkTurma As Integer, nomeAbreviado As Boolean, periodo As Integer)
        ' The list below includes articulated-teaching disciplines; both branches change it, by
        ' padding it or by emptying it, so it is not reused afterwards.
        Me.Cursor = Cursors.WaitCursor
        Dim lDiscp = (New TurmaServiceNovoLayout).DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
        ' One shared empty DTO fills every unused column slot.
        Dim empty As New DTODisciplinasTurma

        ' Each page holds eight discipline columns. With 5 disciplines the list gets 3 empty DTOs
        ' and makes one page. With 19, nDivision is Ceiling(19/8) = 3, and the pages get 8, 8, and
        ' then 3 real plus 5 empty columns.
        Dim nDisciplinasReport As Integer = 8
        ' Only DescricaoPeriodo is used from this, as the period heading printed on each page.
        Dim myPeriodo As DadosPeriodoParaPautas = Helper.GetDatasSemestresOuPeriodos(pkTurma, _periodo, UtilsNewLayout.DaListaDatasPeriodos(), ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)

        If lDiscp.Count <= nDisciplinasReport Then
            'Só existe uma página para a pauta
            For i = lDiscp.Count To nDisciplinasReport - 1
                lDiscp.Add(empty)
            Next

            GenerateReport(lDiscp, pkTurma, nomeAbreviado, periodo, myPeriodo.DescricaoPeriodo)
        Else
            'Existe mais do que um relatório para a pauta da turma
            Dim nDivision As Integer = Math.Ceiling(lDiscp.Count / nDisciplinasReport)
            ' recápitular os dados para a produção do relatório.
            Dim dtAlunos = (New InovarServices.EnsinoSecundario.ImpressoesService).GetDadosAlunosMapaA01C(pkTurma)

            ' Student data is fetched once before this loop and shared by every page, while the
            ' single-page path lets the other overload fetch it.
            For i = 1 To nDivision
                Dim newLDiscp As New List(Of DTODisciplinasTurma)

                For j = 0 To nDisciplinasReport - 1
                    ' Takes disciplines from the front so their order is kept; once the list is
                    ' empty, lDiscp(0) throws and the slot gets the empty DTO instead.
                    Try
                        newLDiscp.Add(lDiscp(0))
                        lDiscp.RemoveAt(0)
                    Catch ex As Exception
                        newLDiscp.Add(empty)
                    End Try
                Next
                GenerateReport(dtAlunos, newLDiscp, pkTurma, nomeAbreviado, periodo, myPeriodo.DescricaoPeriodo)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Create report
    ''' </summary>
    Private Sub GenerateReport(lDiscp As List(Of DTODisciplinasTurma), pkTurma As Integer, nomeAbreviado As Boolean, periodo As Integer, dadosPeriodo As String)
        ' Overload for the single-page path: it loads the class's student data and delegates to
        ' the full overload.
        Dim dtAlunos = (New InovarServices.EnsinoSecundario.ImpressoesService).GetDadosAlunosMapaA01C(pkTurma)

        GenerateReport(dtAlunos, lDiscp, pkTurma, nomeAbreviado, periodo, dadosPeriodo)
    End Sub

    Private Sub GenerateReport(dtAlunos As DataTable, lDiscp As List(Of DTODisciplinasTurma), pkTurma As Integer, nomeAbreviado As Boolean, periodo As Integer, dadosPeriodo As String)
        Dim objTurma As New Turma(pkTurma)
        Dim anoEscolar As New NomeAnoEscolar(objTurma.Fk_Ano)

        Dim escolasrv = New EscolaService
        Dim appHelper = ApplicationHelper.GetFromApplication
        Dim sessao = SessionHelper.GetFromSession
        Dim utilSrv = New InovarServices.GLOBAL_.UtilService

        'Dados de entrada da impressão/relatório
        Dim nomeEscola = escolasrv.DaNomeEscolaPelaTurma(pkTurma)
        Dim nomeEnsino = (New CurriculosService).DaNomeCursoDaTurma(objTurma.Pk_Turma)

        ' Returns one entry per student with their proposals, using the configured process-number
        ' and alphabetical-ordering options and the abbreviated-name choice.
        Dim dados = (New InovarServices.EnsinoSecundario.ImpressoesService).ImprimirMapaA01C(dtAlunos,
                                                             pkTurma,
                                                             _periodo,
                                                             lDiscp,
                                                             appHelper.Config.NumPautaTurmaProcesso,
                                                             sessao.AnoLectivo.Inteiro, UtilsNewLayout.DaListaDatasPeriodos(), appHelper.Config.OrdenarPautaAlfabeticamente, nomeAbreviado)

        ' Reorders the students, offering name, enrolment number and process number as the keys.
        Utils.SetStudentsSorted(dados, Function(x) x.NomeAluno, Function(x) Utils.CInteger(x.NumeroMatricula), Function(x) CInt(x.NumeroProcesso))

        Dim formula1 As New Formula
        Dim doc As New Construtor
        Using report As New RelatorioA01D()
            Dim formula2 As New Formula
            Dim notas As New List(Of Formula.Notas)

            Dim frst = dados.FirstOrDefault

            For Each item In dados

                Dim nota As New Formula.Notas

                nota.NomeAluno = item.NomeAluno
                nota.NumeroProcesso = item.NumeroProcesso
                nota.NumeroMatricula = item.NumeroMatricula

                Dim map = New Dictionary(Of String, Object)

                ' Deferred query keeping only proposals for the periodo argument; it is re-run for
                ' each discipline lookup below.
                Dim propList = (From pr In item.ListaDePropostas
                                Where pr.Periodo = periodo)

                ' Column i+1 gets the discipline name, or its abbreviation when nomeAbreviado is
                ' set, and the student's criteria proposal, teacher proposal and grade for it; a
                ' missing proposal or a blank value shows as "--".
                For i = 0 To lDiscp.Count - 1
                    'Atribui as disciplinas do relatório
                    Dim proposta = propList.FirstOrDefault(Function(x) x.Disciplina = lDiscp(i).Disciplina)
                    map("Disciplina{0}".FormatWith(i + 1)) = If(nomeAbreviado, lDiscp(i).Abreviatura, lDiscp(i).Disciplina)

                    If proposta Is Nothing Then
                        ' The key formats only use {0}, so each key depends on the column number
                        ' alone; for example, column 3 always writes Disciplina3_1Periodo_Nota.
                        map("Disciplina{0}_1Periodo_Criterio".FormatWith(i + 1, 1)) = "--"
                        map("Disciplina{0}_1Periodo_Professor".FormatWith(i + 1, 1)) = "--"
                        map("Disciplina{0}_1Periodo_Nota".FormatWith(i + 1, 1)) = "--"
                    Else
                        map("Disciplina{0}_1Periodo_Criterio".FormatWith(i + 1, proposta.Periodo)) = If(proposta.PropostaCriterio.Trim = "", "--", proposta.PropostaCriterio)
                        map("Disciplina{0}_1Periodo_Professor".FormatWith(i + 1, proposta.Periodo)) = If(proposta.PropostaProfessor.Trim = "", "--", proposta.PropostaProfessor)
                        map("Disciplina{0}_1Periodo_Nota".FormatWith(i + 1, proposta.Periodo)) = If(proposta.Nota.Trim = "", "--", proposta.Nota)
                    End If
                Next

                ' Applies this student's column map to nota before nota joins the list.
                utilSrv.SetValuesOfDictionaryTo(map, nota)

                notas.Add(nota)
            Next

            formula2.NomeEscola = nomeEscola
            formula2.NotasAluno = notas
            formula2.Periodo = dadosPeriodo 'Adiciona a descrição do momento
            formula2.TemMAisde9Disciplinas = lDiscp.Count > 8
            formula2.Ano = anoEscolar.Designacao
            formula2.Turma = objTurma.Designacao
            formula2.AnoLetivo = sessao.AnoLectivo.Texto
            formula2.IDRelatorio = Me.NomeReduzidoRelatorio

            ' Each call adds one page to this button's page set; Imprime publishes all of them
            ' together.
            report.SetToReport(formula2)
            Me.AddPage(report, _tipo, False)
        End Using
    End Sub

End Class
