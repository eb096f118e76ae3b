' Builds a sheet of proposed marks per student, showing the criteria-based proposal and the
' teacher's proposal for each subject and period. A button click or Print(send) runs the
' parameterless Print, which checks that the session has a class and period dates, then opens the
' pre-print dialog with Imprime as its callback. Imprime stores the chosen format, period and
' moment in fields and runs GenerateReports for each selected class. It then publishes all
' accumulated pages as the PDF bytes. GenerateReports cuts a class's subjects into fixed-width
' chunks, and GenerateReport fills and adds one page per chunk.
Option Strict On
Option Explicit On
Imports Relatorios.Alunos.A01C
Imports InovarServices
Imports InovarMais.Core.Extensions
Imports InovarMais.Core
Imports InovarServices.EnsinoBasico
Imports InovarDal.IdentOrmModel
Public Class A01C : Inherits ButtonTelerik : Implements IAmReportButton
    ''' <summary>
    ''' Starts True and keeps the last value passed to Print(send), so later button clicks reuse it.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until Imprime has published a run.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Set by Imprime from the dialog and read by GenerateReports and GenerateReport, so these hold
    ''' meaningful values only during a print run.
    ''' </summary>
    Private _tipo As InovarMais.Core.Shared.DownloadContentType
    Private _periodo As Integer
    Private _usaSemestres As Boolean
    Private _momento As OrganizacaoPeriodo

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "A01C")
        ButtonToolTip = "Pauta de propostas anual (critérios de avaliação e professor)"
        ' A click runs the parameterless Print with whatever _send currently holds.
        SetActionToPrintClick(AddressOf Print)
    End Sub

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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Gives every ReportDataNeeded value a False entry so each key exists, then marks only
            ' the single class and the class list as required.
            Dim toret As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each l In [Enum].GetValues(GetType(ReportDataNeeded))
                toret(CType(l, ReportDataNeeded)) = False
            Next
            toret(ReportDataNeeded.Turma) = True
            toret(ReportDataNeeded.Turmas) = True
            Return toret
        End Get
    End Property

    Private Sub Print()
        Dim sh = SessionHelper.GetFromSession

        ' Needs either a single class or a class list; when both are set, Imprime uses the list.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' Fewer than six period-date entries stops the run before the dialog opens.
        If UtilsNewLayout.DaListaDatasPeriodos().Count < 6 Then
            MyMsg.W("Não é possível recalcular as propostas de nota dos critérios de avaliação porque as datas dos períodos não estão definidas")
            Exit Sub
        End If
        ' Decides whether the dialog asks for a moment or a period, and which service
        ' GenerateReport calls later.
        _usaSemestres = Vars.SingularCases.EscolaUsaSemestres(sh.AnoLectivo.Inteiro)

        PrePrint.Open(AddressOf Imprime, If(_usaSemestres, PrePrint.Opcao.Momentos, PrePrint.Opcao.Periodo), PrePrint.Opcao.PDF_DOC_Excel, PrePrint.Opcao.NomeAlunoAbreviado)
    End Sub

    ''' <summary>
    ''' Runs as the dialog callback, after the user has chosen a format, a period or moment, and the
    ''' name style.
    ''' </summary>
    Private Sub Imprime(data As PrePrintDTO)
        _tipo = data.Formato
        _periodo = data.Periodo
        _momento = data.Momento
        Dim sh = SessionHelper.GetFromSession
        If sh.Report.Turmas.Count > 0 Then
            For Each kvp In sh.Report.Turmas
                GenerateReports(kvp.Key, data.NomeAbreviado, _periodo)
            Next
        Else
            GenerateReports(sh.Report.FK_Turma, data.NomeAbreviado, _periodo)
        End If

        ' Runs once after every class has added its pages, so all classes end up in one document.
        _pdf = PublishWithFileName(_send, _tipo, "", NomeReduzidoRelatorio, False)
    End Sub

    ''' <summary>
    ''' Picks the page width from the class organisation, then calls GenerateReport once per chunk
    ''' of subjects.
    ''' </summary>
    Private Sub GenerateReports(pkTurma As Integer, nomeAbreviado As Boolean, periodo As Integer)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim lTurmaDisc = (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaListaDisciplinasTurmaEDeEnsinoArticulado(pkTurma, True)
        ' Placeholder subject used to pad a page up to the fixed column count.
        Dim disciplinaVazia As New DALDTOs.DTODisciplinasTurma(0, 0, 0, 0, 0, "", "", 0, "", 0, 0, 0, False, "", 0, False, 0, 0)


        Dim tipoOrganiza = InovarServices.Semestres.MomentosAvaliacaoHelper.GetTipoOrganizacao(InovarMais.Core.Shared.AppItem.Turma, pkTurma)
        ' Columns per page are 8 for periods, 12 for annual and 6 for semesters; any other type
        ' leaves 0.
        Dim numDisciplinas = 0

        If tipoOrganiza = Organizacao.TipoOrganizacao.PorPeriodos Then
            numDisciplinas = 8
        End If

        If tipoOrganiza = Organizacao.TipoOrganizacao.Anual Then
            numDisciplinas = 12
        End If

        If tipoOrganiza = Organizacao.TipoOrganizacao.PorSemestres Then
            numDisciplinas = 6
        End If

        Dim DadosDatasPeriodos = Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, _periodo, UtilsNewLayout.DaListaDatasPeriodos, ApplicationHelper.GetFromApplication.Config.TotalAulasFaltasPorPeriodo)

        ' Pads a short list to exactly numDisciplinas: with 5 subjects and 8 columns, i runs from
        ' 4 to 6 and adds 3 blanks; with no subjects it runs from -1 to 6 and adds 8.
        If lTurmaDisc.Count <= numDisciplinas Then
            For i = lTurmaDisc.Count - 1 To numDisciplinas - 2
                lTurmaDisc.Add(disciplinaVazia)
            Next

            GenerateReport(lTurmaDisc, pkTurma, nomeAbreviado, periodo, DadosDatasPeriodos.DescricaoPeriodo, tipoOrganiza)

        Else
            ' Longer lists become ceiling(count/numDisciplinas) pages; for example, 10 subjects
            ' with 8 columns gives 2 pages, the second holding 2 subjects and 6 blanks.
            For i = 1 To CInt(Math.Ceiling(CDbl(lTurmaDisc.Count) / numDisciplinas))
                Dim lDisciplinasAPassar As New List(Of DALDTOs.DTODisciplinasTurma)
                For x = 0 To numDisciplinas - 1
                    ' Takes items from the front of lTurmaDisc and consumes it; once the list is
                    ' empty, Item(0) throws and the catch adds a blank instead.
                    Try
                        lDisciplinasAPassar.Add(lTurmaDisc.Item(0))
                        lTurmaDisc.RemoveAt(0)
                    Catch ex As Exception
                        lDisciplinasAPassar.Add(disciplinaVazia)
                    End Try
                Next
                GenerateReport(lDisciplinasAPassar, pkTurma, nomeAbreviado, periodo, DadosDatasPeriodos.DescricaoPeriodo, tipoOrganiza)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Loads the school and class details and each student's proposals, flattens them into
    ''' per-column values, then adds one report page.
    ''' </summary>
    Private Sub GenerateReport(lDiscp As List(Of DALDTOs.DTODisciplinasTurma), pkTurma As Integer, nomeAbreviado As Boolean, periodo As Integer, nomePeriodo As String, organizacao As Organizacao.TipoOrganizacao)
        Dim sEB = New InovarServices.EnsinoBasico.TurmaService
        Dim serEsc As New InovarServices.GLOBAL_.EscolaService
        Dim appHelper = ApplicationHelper.GetFromApplication
        Dim sh As SessionHelper = SessionHelper.GetFromSession
        Dim uS As New InovarServices.GLOBAL_.UtilService

        Dim escola = serEsc.DaNomeEscolaPelaTurma(pkTurma)
        Dim nomeCurso = (New CurriculosService).DaNomeCursoDaTurma(pkTurma)
        Dim lNotas As New List(Of EnsinoSecundario.ImpressoesService.NotasPropostas)
        ' Schools with semesters fetch proposals by moment; the others fetch them by period and
        ' pass the period date list.
        If _usaSemestres Then
            lNotas = Semestres.AO1.ImprimeA01C(pkTurma, _momento, lDiscp, appHelper.Config.NumPautaTurmaProcesso, sh.AnoLectivo.Inteiro, appHelper.Config.OrdenarPautaAlfabeticamente, nomeAbreviado)
        Else

            lNotas = (New InovarServices.EnsinoSecundario.ImpressoesService).ImprimirMapaA01C(pkTurma, _periodo, lDiscp, appHelper.Config.NumPautaTurmaProcesso, sh.AnoLectivo.Inteiro, UtilsNewLayout.DaListaDatasPeriodos(), appHelper.Config.OrdenarPautaAlfabeticamente, nomeAbreviado)

        End If
        ' Sorts students using the name, enrolment-number and process-number selectors given here.
        Utils.SetStudentsSorted(lNotas, Function(x) x.NomeAluno, Function(x) CInt(x.NumeroMatricula), Function(x) CInt(x.NumeroProcesso))

        Dim toPrt = New Formula()
        Dim cons = New Construtor()
        Using report = New RelatorioA01C(organizacao)
            Dim f = New Formula()
            Dim lNotasFinal As New List(Of Formula.Notas)
            Dim primeiro = lNotas.FirstOrDefault
            For Each a In lNotas
                Dim notasAluno = New Formula.Notas
                notasAluno.NomeAluno = a.NomeAluno
                notasAluno.NumeroProcesso = a.NumeroProcesso
                notasAluno.NumeroMatricula = a.NumeroMatricula
                ' Holds values keyed DisciplinaN, DisciplinaN_P_Criterio and
                ' DisciplinaN_P_Professor, where N is the 1-based column and P is the period from
                ' 1 to 3.
                Dim d = New Dictionary(Of String, Object)
                Dim notasP1 = a.ListaDePropostas.Where(Function(x) x.Periodo = 1)
                Dim notasP2 = a.ListaDePropostas.Where(Function(x) x.Periodo = 2)
                Dim notasP3 = a.ListaDePropostas.Where(Function(x) x.Periodo = 3)

                For i = 0 To lDiscp.Count - 1
                    ' Subjects match by name, so a placeholder or a subject without a proposal for
                    ' that period shows '--'.
                    Dim notaP1 = notasP1.FirstOrDefault(Function(x) x.Disciplina = lDiscp(i).Disciplina)
                    Dim notaP2 = notasP2.FirstOrDefault(Function(x) x.Disciplina = lDiscp(i).Disciplina)
                    Dim notaP3 = notasP3.FirstOrDefault(Function(x) x.Disciplina = lDiscp(i).Disciplina)
                    d("Disciplina{0}".FormatWith(i + 1)) = If(nomeAbreviado, lDiscp(i).Abreviatura, lDiscp(i).Disciplina)
                    If notaP1 Is Nothing Then
                        d("Disciplina{0}_{1}_Criterio".FormatWith(i + 1, 1)) = "--"
                        d("Disciplina{0}_{1}_Professor".FormatWith(i + 1, 1)) = "--"
                    Else
                        ' A proposal that is empty or only spaces also shows as '--'.
                        d("Disciplina{0}_{1}_Criterio".FormatWith(i + 1, notaP1.Periodo)) = If(notaP1.PropostaCriterio.Trim = "", "--", notaP1.PropostaCriterio)
                        d("Disciplina{0}_{1}_Professor".FormatWith(i + 1, notaP1.Periodo)) = If(notaP1.PropostaProfessor.Trim = "", "--", notaP1.PropostaProfessor)
                    End If


                    ' Periods after the chosen one are blanked even when data exists; with periodo
                    ' 2, every period-3 column is '--'.
                    If notaP2 Is Nothing OrElse periodo < 2 Then
                        d("Disciplina{0}_{1}_Criterio".FormatWith(i + 1, 2)) = "--"
                        d("Disciplina{0}_{1}_Professor".FormatWith(i + 1, 2)) = "--"
                    Else
                        d("Disciplina{0}_{1}_Criterio".FormatWith(i + 1, notaP2.Periodo)) = If(notaP2.PropostaCriterio.Trim = "", "--", notaP2.PropostaCriterio)
                        d("Disciplina{0}_{1}_Professor".FormatWith(i + 1, notaP2.Periodo)) = If(notaP2.PropostaProfessor.Trim = "", "--", notaP2.PropostaProfessor)
                    End If

                    If notaP3 Is Nothing OrElse periodo < 3 Then
                        d("Disciplina{0}_{1}_Criterio".FormatWith(i + 1, 3)) = "--"
                        d("Disciplina{0}_{1}_Professor".FormatWith(i + 1, 3)) = "--"
                    Else
                        d("Disciplina{0}_{1}_Criterio".FormatWith(i + 1, notaP3.Periodo)) = If(notaP3.PropostaCriterio.Trim = "", "--", notaP3.PropostaCriterio)
                        d("Disciplina{0}_{1}_Professor".FormatWith(i + 1, notaP3.Periodo)) = If(notaP3.PropostaProfessor.Trim = "", "--", notaP3.PropostaProfessor)
                    End If
                Next

                ' Hands the filled dictionary and notasAluno to the utility before the student
                ' joins the page list.
                uS.SetValuesOfDictionaryTo(d, notasAluno)

                lNotasFinal.Add(notasAluno)
            Next

            DirectCast(f, Construtor).NomeEscola = escola
            f.NotasAluno = lNotasFinal
            ' After padding in GenerateReports, Count equals the column width: 8 sets only the
            ' more-than-6 flag, 12 sets the more-than-6 and more-than-8 flags, and 6 sets none.
            f.TemMAisde8Disciplinas = lDiscp.Count > 8
            f.TemMAisde6Disciplinas = lDiscp.Count > 6
            f.TemMAisde12Disciplinas = lDiscp.Count > 12
            DirectCast(f, Construtor).Periodo = nomePeriodo
            DirectCast(f, Construtor).Ano = sEB.DaNomeAnoTurma(pkTurma)
            DirectCast(f, Construtor).Turma = sEB.DaDesignacaoTurma(pkTurma)
            DirectCast(f, Construtor).AnoLetivo = sh.AnoLectivo.Texto
            DirectCast(f, Construtor).IDRelatorio = NomeReduzidoRelatorio
            report.SetToReport(f)
            ' Adds this page in the chosen format; Imprime publishes all pages afterwards.
            AddPage(report, _tipo, False)
        End Using
    End Sub


End Class
