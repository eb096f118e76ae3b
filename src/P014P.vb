' Builds the proposals grade sheet report for one or more selected classes, as PDF or Word. Print
' gathers the selected class IDs and school settings into fields and opens a dialog. The dialog's
' confirm callback, ImprimeMapa014P, stores the chosen options and starts GeraMapa as a background
' task, with MostraResultados to run when it finishes. For each class, GeraMapa collects subjects
' from the course's year classes through GetListaDisciplinas, fetches the entry list and data
' table, cuts the columns into fixed-width pages padded up to Campo48, and passes each page to
' ImprimePautaAvaliacaoPeriodica to add. MostraResultados then shows the error text left in
' _ErroBarraProgresso or publishes all added pages as one file.
Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.IO
Imports System.Linq
Imports EnsinoBasico.Reporting
Imports EnsinoBasico.Excel
Imports InovarServices.EnsinoBasico
Imports InovarServices
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Data.ClientApplication
Imports CrystalDecisions.CrystalReports.Engine
Imports Gizmox.WebGUI.Forms

''' <summary>
''' All per-run state lives in the fields below. Print resets it, the dialog callback fills it, and
''' the background task reads it, so the fields must be set before the task starts.
''' </summary>
Public Class P014P
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName; the parameterless Print overload sets it to True.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Holds whatever the last successful MostraResultados publish returned, and is exposed through
    ''' PDF.
    ''' </summary>
    Private _pdf As Byte()
    Private ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesServiceNew2
    Private ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    ''' <summary>
    ''' Keys of the form "Pk#sigla#component" sorted by Ordem, rebuilt for each class.
    ''' </summary>
    Private _ListaDisciplinas As New List(Of String)
    ''' <summary>
    ''' One '#'-separated entry per subject column. Multi-page runs consume it from the front, one
    ''' page at a time.
    ''' </summary>
    Private _ListaNotas As New List(Of String)
    Private _Turmas As New List(Of Integer)
    ''' <summary>
    ''' Non-zero year-class IDs of the current class's course, refilled by GetListaDisciplinas for
    ''' each class.
    ''' </summary>
    Private _ListaTFinal As New List(Of Integer)
    Private _DataInicio As Date = Nothing
    Private _DataFim As Date = Nothing
    Private _TodosAlunos As Boolean = False
    Private _LFaltas As New List(Of Integer)
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _IDDaEscola As Integer = 0
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _LogotiposRelatoriosDataTable As New DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _PeriodoAtivoTexto As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _ImprimirPeriodoAtivo As Boolean
    Private _ImpEmWord As Boolean
    Private _AnoCurricular123 As Boolean = False
    Private _SemRegistoFaltas As Boolean = False
    Private _IncluirFCT As Boolean = False

    Private _extensao = ""
    Private _tipo As DownloadContentType

    Private _ModulosTodosAnos As Boolean

    ''' <summary>
    ''' Empty means success. Any non-blank text makes MostraResultados show a message instead of
    ''' publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""

    Sub New(nomeMenu As String)
        NomeOriginalBotao = "P014P"
        ' The menu name and the fixed code "P014P" produce the visible button text. The tooltip
        ' doubles as the long report name.
        ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, NomeOriginalBotao, NomeOriginalBotao)
        ButtonToolTip = "Pauta de propostas"

        ' Registers Print as the click action, so a click runs the same path as an external Print
        ' call.
        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print

        Me._send = send

        Dim AppHelper = ApplicationHelper.GetFromApplication
        Dim Sessao = SessionHelper.GetFromSession
        _Turmas = New List(Of Integer)

        ' With no multi-selection but a single current class, that class is added to the session's
        ' own collection, so the session changes as well as _Turmas.
        If Sessao.Report.Turmas.Count = 0 AndAlso Sessao.Report.FK_Turma <> 0 Then
            Sessao.Report.Turmas.Add(Sessao.Report.FK_Turma, Sessao.Report.Nome_Turma)
        End If

        ' Duplicate keys are skipped, so each class produces its pages only once.
        For Each Turma As KeyValuePair(Of Integer, String) In Sessao.Report.Turmas
            If Not _Turmas.Contains(Turma.Key) Then _Turmas.Add(Turma.Key)
        Next

        ' Clears leftovers from a previous run, because the dialog may never confirm and GeraMapa
        ' reads these fields.
        _ListaDisciplinas = New List(Of String)
        _ListaNotas = New List(Of String)
        _ListaTFinal = New List(Of Integer)
        _DataInicio = Nothing
        _DataFim = Nothing
        _TodosAlunos = False
        _LFaltas = New List(Of Integer)

        ' Settings are copied into fields here, before the background task starts, so GeraMapa
        ' does not read the application or session objects itself.
        _ConfigOrdemNAturalModulos = AppHelper.Config_profissional.ConfigOrdemNAturalModulos
        _IDDaEscola = AppHelper.Escola.ID
        _OrdemPautaAlfabetica = AppHelper.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = AppHelper.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = AppHelper.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = AppHelper.Escola_Profissional.NomeImpressao

        _AnoLectivoTexto = Sessao.AnoLectivoProfissional.AnoLectivoTexto
        _PeriodoAtivoTexto = Sessao.AnoLectivoProfissional.AnoLectivoPeriodoActivoTexto
        _LicenciadoNosRelatorios = AppHelper.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = AppHelper.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = AppHelper.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = AppHelper.Config_profissional.AnoCurricular123

        ' '+' binds tighter than '&', so the upper bound uses the year after AnoLectivoInteiro: a
        ' year Y gives 01-09-Y to 31-08-(Y+1).
        Dim MyForm As New JEscolherDadosP014P With {.Data_Minima = CDateMinha("01-09-" & Sessao.AnoLectivoProfissional.AnoLectivoInteiro),
                                                    .Data_Maxima = CDateMinha("31-08-" & Sessao.AnoLectivoProfissional.AnoLectivoInteiro + 1)}
        MyForm.PopulateForm()
        ' The report runs only if the dialog calls back through PodeImprimir; closing it without
        ' confirming leaves nothing produced.
        MyForm.PodeImprimir = AddressOf ImprimeMapa014P
        MyForm.ShowDialog()

    End Sub

#Region "Properties"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return Me.ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False, and then only Turma and Turmas are turned on.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Dados As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each Item As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Dados(Item) = False
            Next
            Dados(ReportDataNeeded.Turma) = True
            Dados(ReportDataNeeded.Turmas) = True
            Return Dados
        End Get
    End Property

    ''' <summary>
    ''' The report is offered only for the CEF level.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.CEF}
        End Get
    End Property

    ''' <summary>
    ''' Only valid after a successful MostraResultados; it keeps its old value when a run ends in an
    ''' error message.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


#End Region



    Public Sub Print()

        Print(True)

    End Sub

    ''' <summary>
    ''' Dialog callback. It stores every option in fields for the background task, because GeraMapa
    ''' takes no arguments.
    ''' </summary>
    Private Sub ImprimeMapa014P(DataInicio As Date, DataFim As Date, LFaltas As List(Of Integer), ImprimirPeriodo As Boolean, EmWord As Boolean, ModulosTodosAnos As Boolean, SemRegistoFaltas As Boolean, IncluirFCT As Boolean)

        Me.Cursor = Cursors.WaitCursor
        Dim Sessao = SessionHelper.GetFromSession
        _DataInicio = DataInicio
        _DataFim = DataFim
        _LFaltas = LFaltas
        _ImprimirPeriodoAtivo = ImprimirPeriodo
        _ImpEmWord = EmWord
        _SemRegistoFaltas = SemRegistoFaltas
        _IncluirFCT = IncluirFCT

        _ModulosTodosAnos = ModulosTodosAnos

        ' The output type and the file extension must match, since both go to PublishWithFileName.
        If EmWord Then
            _tipo = DownloadContentType.Word
            _extensao = ".docx"
        Else
            _tipo = DownloadContentType.Pdf
            _extensao = ".pdf"
        End If

        Me.Cursor = Cursors.Default
        ' GeraMapa runs as the task and MostraResultados as its completion. GeraMapa must call
        ' SetAsyncTaskAsFinished on every path.
        Me.StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300, "", Nothing)


    End Sub

    ''' <summary>
    ''' Appends to _ListaDisciplinas and _ListaTFinal rather than replacing them, so the caller must
    ''' clear both first. A zero ID means that year class does not exist and is skipped.
    ''' </summary>
    Private Sub GetListaDisciplinas(IDTurma1Ano As Integer, IDTurma2Ano As Integer, IDTurma3Ano As Integer)


        Dim ListaDisciplinas As New List(Of Tuple(Of String, Integer))

        ' The first year adds every subject without a duplicate check, since the list is still
        ' empty at this point.
        If IDTurma1Ano <> 0 Then

            _ListaTFinal.Add(IDTurma1Ano)

            For Each DisciplinaTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma1Ano, 1, False)
                If _IncluirFCT Then
                    ListaDisciplinas.Add(Tuple.Create(DisciplinaTurma.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DisciplinaTurma.NomeAbreviado) & "#" & DisciplinaTurma.ID_ComponenteFormacao, DisciplinaTurma.Ordem))
                Else
                    ' Unless _IncluirFCT is set, discipline 323 is left out for every year.
                    If DisciplinaTurma.Pk_Disciplina <> 323 Then  ' SRF-2019/00113
                        ListaDisciplinas.Add(Tuple.Create(DisciplinaTurma.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DisciplinaTurma.NomeAbreviado) & "#" & DisciplinaTurma.ID_ComponenteFormacao, DisciplinaTurma.Ordem))
                    End If
                End If
            Next

        End If


        If IDTurma2Ano <> 0 Then

            _ListaTFinal.Add(IDTurma2Ano)

            For Each DisciplinaTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma2Ano, 1, False)
                Dim Sigla = DisciplinaTurma.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DisciplinaTurma.NomeAbreviado) & "#" & DisciplinaTurma.ID_ComponenteFormacao
                If _IncluirFCT Then
                    ' A later year's subject is skipped when its key already equals an
                    ' earlier key, so a subject taught in several years is listed once, under the
                    ' first year's Ordem.
                    If ListaDisciplinas.Where(Function(x) x.Item1 = Sigla).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Sigla, DisciplinaTurma.Ordem))
                    End If
                Else
                    If DisciplinaTurma.Pk_Disciplina <> 323 AndAlso ListaDisciplinas.Where(Function(x) x.Item1 = Sigla).Count = 0 Then ' SRF-2019/00113
                        ListaDisciplinas.Add(Tuple.Create(Sigla, DisciplinaTurma.Ordem))
                    End If
                End If

            Next

        End If

        If IDTurma3Ano <> 0 Then

            _ListaTFinal.Add(IDTurma3Ano)

            For Each DisciplinaTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma3Ano, 1, False)
                Dim Sigla = DisciplinaTurma.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(DisciplinaTurma.NomeAbreviado) & "#" & DisciplinaTurma.ID_ComponenteFormacao
                If _IncluirFCT Then
                    If ListaDisciplinas.Where(Function(x) x.Item1 = Sigla).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Sigla, DisciplinaTurma.Ordem))
                    End If
                Else
                    If DisciplinaTurma.Pk_Disciplina <> 323 AndAlso ListaDisciplinas.Where(Function(x) x.Item1 = Sigla).Count = 0 Then
                        ListaDisciplinas.Add(Tuple.Create(Sigla, DisciplinaTurma.Ordem))
                    End If
                End If
            Next

        End If

        ' OrderBy is stable, so subjects with equal Ordem keep the order in which the years added
        ' them.
        For Each Tupulo In ListaDisciplinas.OrderBy(Function(x) x.Item2)
            _ListaDisciplinas.Add(Tupulo.Item1)
        Next

    End Sub


    ''' <summary>
    ''' Runs in the background. Any exception ends the whole run with its text as the error, and any
    ''' pages already added for earlier classes are not published.
    ''' </summary>
    Private Sub GeraMapa()


        _ErroBarraProgresso = ""

        Dim ServicoTurmaWEB As New InovarProfissionalDAL.DAL.TurmaWebService
        Dim TemDados As Boolean = False

        Try

            For Each Turma As Integer In _Turmas
                ' Per-class lists are cleared because GetListaDisciplinas and the padding below
                ' append to them.
                _ListaTFinal.Clear()
                _ListaDisciplinas.Clear()
                _ListaNotas.Clear()

                ' Expects at least three elements, one ID per year, with 0 for a missing year.
                Dim LTurmas = ServicoTurma.DaLista3TurmasCurso(Turma, _IDDaEscola)
                Dim IDTurma1Ano = LTurmas(0)
                Dim IDTurma2Ano = LTurmas(1)
                Dim IDTurma3Ano = LTurmas(2)

                GetListaDisciplinas(IDTurma1Ano, IDTurma2Ano, IDTurma3Ano)

                Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(Turma)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(Turma)

                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(Turma, _AnoCurricular123)


                ' _ListaNotas is passed in empty and replaced by the returned list.
                _ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas_014P(_ListaDisciplinas,
                                                                                     _ListaNotas,
                                                                                     _ListaTFinal,
                                                                                     _DataInicio,
                                                                                     _DataFim,
                                                                                     True,
                                                                                     _ConfigOrdemNAturalModulos,
                                                                                     False,
                                                                                     _IncluirFCT)

                ' Removes entries carrying the "#Flts#" marker, leaving one fewer subject entry
                ' for each removed one.
                If _SemRegistoFaltas Then
                    _ListaNotas.RemoveAll(Function(x) x.Contains("#Flts#"))
                End If

                ' A class without entries is skipped. MostraResultados shows the message instead
                ' of publishing only when no class has entries.
                If _ListaNotas.Count = 0 Then
                    Me.Cursor = Cursors.Default
                    Continue For
                End If
                TemDados = True

                Dim DT = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica_014P(_ListaDisciplinas,
                                                                                      _ListaNotas,
                                                                                      _ListaTFinal,
                                                                                      _DataInicio,
                                                                                      _DataFim,
                                                                                      _DataInicio,
                                                                                      _DataFim,
                                                                                      _ConfigOrdemNAturalModulos,
                                                                                      _IDDaEscola,
                                                                                      _OrdemPautaAlfabetica,
                                                                                      _NumPautaTurmaProcesso,
                                                                                      _LFaltas,
                                                                                      True,
                                                                                      False,
                                                                                      Turma)


                ' Also skips the class, but without setting an error, so pages added for other
                ' classes are still published.
                If DT.Rows.Count = 0 Then
                    Continue For
                End If

                Dim Reporte As Integer = 46
                Dim MaximoDeDisciplinas As Integer = 48
                Dim Excel = 49
                Dim VezesLinhasEmBranco As Integer = 45

                ' Subject columns are named Campo3 onward, after two leading columns. For example,
                ' 10 columns give 8 subjects in Campo3..Campo10.
                Dim QtdDisciplinas = DT.Columns.Count - 2

                Dim Teste1 As Integer = 0
                ' Single-page case. For example, 40 subjects occupy Campo3..Campo42, so
                ' Campo43..Campo48 are added as "--" with six "0##0##" entries, and every page
                ' ends up with the same layout up to Campo48.
                If QtdDisciplinas <= Reporte Then
                    For x = QtdDisciplinas + 3 To MaximoDeDisciplinas
                        ' Teste1 keeps the last padded column number, or stays 0 when exactly 46
                        ' subjects leave nothing to pad.
                        Teste1 = x
                        DT.Columns.Add("Campo" & x, GetType(String))
                        DT.AcceptChanges()
                        For Each rw As DataRow In DT.Rows
                            rw("Campo" & x) = "--"
                            rw.AcceptChanges()
                        Next
                        ' Keeps _ListaNotas aligned with the padded columns: one placeholder per
                        ' added column.
                        _ListaNotas.Add("0##0##")
                    Next
                    ImprimePautaAvaliacaoPeriodica(DT, _ListaNotas, Turma, NomeTurma, _DataInicio.ToShortDateString, _DataFim.ToShortDateString, AnoInicioFim, NomeCurso)

                Else

                    ' For example, 100 subjects give Ceiling(100/46) = 3 pages.
                    Dim NumeroDeReportes As Integer = CInteger(Math.Ceiling(QtdDisciplinas / Reporte))

                    Dim ListadeVezes As New Dictionary(Of Integer, Integer)

                    ' Maps page number to its first subject column number, stepping by Reporte
                    ' (46). With six keys, at most six pages are produced per class.
                    ListadeVezes.Add(1, 3)
                    ListadeVezes.Add(2, 49)
                    ListadeVezes.Add(3, 95)
                    ListadeVezes.Add(4, 141)
                    ListadeVezes.Add(5, 187)
                    ListadeVezes.Add(6, 233)

                    For Each item In ListadeVezes.Keys
                        If item <= NumeroDeReportes Then

                            ' Each page starts from a full copy of the class table, so removing
                            ' columns never affects the other pages.
                            Dim DTCopy = DT.Copy

                            Dim ListaNotasCania As New List(Of String)

                            ' Keeps columns from the page's start through start plus Reporte. With
                            ' 100 subjects, page 2 keeps Campo49..Campo95 and page 3 keeps
                            ' Campo95..Campo102.
                            For y = 3 To QtdDisciplinas + 2
                                If y < ListadeVezes(item) Or y > ListadeVezes(item) + Reporte Then
                                    DTCopy.Columns.Remove("Campo" & y)
                                End If
                            Next

                            DTCopy.AcceptChanges()

                            ' Teste1 is only set in the single-page branch, so here it is still 0
                            ' and the page's columns are always renumbered from Campo3.
                            If Teste1 <> 1 Then
                                ' Renaming by position cannot clash. On page 2, Campo49 becomes
                                ' Campo3 first, which frees the name Campo49 for the column that
                                ' used to be Campo95.
                                For x = 2 To DTCopy.Columns.Count - 1
                                    DTCopy.Columns(x).ColumnName = "Campo" & x + 1
                                Next
                                DTCopy.AcceptChanges()
                            End If

                            ' After renumbering, the last column is Campo(Count), so padding
                            ' continues from Count+1. The page 3 example has 10 columns and gets
                            ' Campo11..Campo48 added.
                            For x = DTCopy.Columns.Count + 1 To MaximoDeDisciplinas
                                DTCopy.Columns.Add("Campo" & x, GetType(String))
                                DTCopy.AcceptChanges()
                                For Each rw As DataRow In DTCopy.Rows
                                    rw("Campo" & x) = "--"
                                    rw.AcceptChanges()
                                Next
                            Next

                            ' Takes 46 entries (0 to 45) from the front of _ListaNotas. The pages
                            ' must therefore be produced in order, and once the list runs out, the
                            ' failed index access adds a "0##0##" placeholder instead.
                            For z = 0 To VezesLinhasEmBranco
                                Try
                                    ListaNotasCania.Add(_ListaNotas(0))
                                    _ListaNotas.RemoveAt(0)
                                Catch ex As Exception
                                    ListaNotasCania.Add("0##0##")
                                End Try
                            Next

                            ImprimePautaAvaliacaoPeriodica(DTCopy, ListaNotasCania, Turma, NomeTurma, _DataInicio.ToShortDateString, _DataFim.ToShortDateString, AnoInicioFim, NomeCurso)

                        End If

                    Next

                End If

            Next
            ' Set only when every class had an empty entry list. Classes with entries but an empty
            ' table do not count as missing data.
            If Not TemDados Then
                _ErroBarraProgresso = "Não existem dados para este intervalo de datas."
            End If

        Catch ex As Exception
            ' The full exception text, stack included, becomes the message shown to the user.
            _ErroBarraProgresso = ex.ToString
        Finally
            ' Runs on success and on failure alike, so the completion callback always fires.
            Me.SetAsyncTaskAsFinished()
        End Try

    End Sub


    Private Sub MostraResultados()

        ' Whitespace-only error text counts as success.
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)

        Else
            Me.Cursor = Cursors.WaitCursor
            ' Publishes every page added by AddPage during the run as a single file named after
            ' the short report name, in the format chosen in the dialog.
            _pdf = Me.PublishWithFileName(Me._send, _tipo, _extensao, NomeReduzidoRelatorio, False)

            Me.Cursor = Cursors.Default
        End If

    End Sub

    ''' <summary>
    ''' Adds one page. DT holds columns Campo3..Campo48, and entry x of ListaNotas labels column
    ''' x+3, so the two must stay aligned.
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodica(DT As DataTable, ListaNotas As List(Of String), IDTurma As Integer, NomeTurma As String, DataInicio As String, DataFim As String, AnoInicioFim As String, NomeCurso As String)


        Dim ServicoUtil As New InovarServices.GLOBAL_.UtilService
        Dim PeriodoActivo As String = ""

        ' The extra period label appears only on request. For schools using semesters it is the
        ' class's current evaluation moment; otherwise it is the session's active period text.
        ' Either way it is wrapped in parentheses.
        If _ImprimirPeriodoAtivo Then

            Dim Turma = New InovarProfissionalDAL.DAL.Turma(IDTurma)
            If EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(Turma.AnoLectivo) Then

                Dim MomentoActivo As New MomentosDeAvaliacaoHelper(IDTurma, AppItem.EnsinoProfissional)
                PeriodoActivo = "(" & MomentoActivo.GetMomentoAtivo.Designacao & ")"

            Else

                PeriodoActivo = "(" & _PeriodoAtivoTexto & ")"

            End If

        End If

        Dim CorpoPauta As Relatorios.Profissional.P14.Construtor

        CorpoPauta = New Relatorios.Profissional.P14.Construtor With {.NomeEscola = _EscolaNomeEscolaImpressao,
                                                                     .NomeCurso = NomeCurso,
                                                                     .AnoInicioFim = AnoInicioFim,
                                                                     .NomeTurma = NomeTurma,
                                                                     .AnoLetivo = _AnoLectivoTexto,
                                                                     .Periodo = "De " & DataInicio & " até " & DataFim,
                                                                     .Periodo2 = PeriodoActivo,
                                                                     .TituloRelatorio = "Pauta de Propostas " & If(_SemRegistoFaltas, " (sem registo de faltas)", ""),
                                                                     .NomeMod = "Mod. P014P",
                                                                     .Legenda = ReportingHelper.GetLegenda_P014}


        Dim dict As New Dictionary(Of String, Object)
        ' Header keys are numbered from 3 to match the table's Campo column numbers.
        For x = 0 To ListaNotas.Count - 1
            ' Fields 1, 3 and 4 become subject, module and grade. The placeholder "0##0##" splits
            ' into five fields, so all three come out empty.
            Dim Vector() = Split(ListaNotas(x), "#")
            dict.Add("Disciplina" & x + 3, Vector(1))
            dict.Add("Modulo" & x + 3, Vector(3))
            dict.Add("Nota" & x + 3, Vector(4))

            ' An entry is flagged when it carries any of the absence markers #Flts#, #FJ# or #FI#.
            dict.Add("ComFaltaNota" & x + 3, ListaNotas(x).Contains("#Flts#") OrElse ListaNotas(x).Contains("#FJ#") OrElse ListaNotas(x).Contains("#FI#"))
        Next

        Dim Cabecalho = New Relatorios.Profissional.P14.Cabecalho
        ' The numbered values are copied from the dictionary onto the header object.
        ServicoUtil.SetValuesOfDictionaryTo(dict, Cabecalho)

        Dim Pdf As Boolean = _tipo = DownloadContentType.Excel

        Dim Relatorio As New Relatorios.Profissional.P14(CorpoPauta, Relatorios.Profissional.P14.TipoRelatorio.P14P, Pdf)
        Relatorio.SetToReport(DT, Cabecalho)

        ' Appends the page to the report being built, in the run's chosen output type. Nothing is
        ' published until MostraResultados runs.
        AddPage(Relatorio, Me._tipo, False)

    End Sub


End Class
