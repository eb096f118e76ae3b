' Produces a global assessment sheet for one or more vocational classes, as PDF, Word or Excel.
' Print gathers the selected classes and school settings into fields and opens an options form;
' the form calls ImprimeMapa, which stores the chosen options and starts GeraMapa as a background
' task, followed by MostraResultados. GeraMapa works through each class in turn. It builds the
' subject list from up to three year-classes, fetches the grade header list and the student table,
' and splits wide tables into pages of fixed column width. Each page goes through
' ImprimePautaAvaliacaoPeriodica to AddPage, and MostraResultados then publishes every page added,
' or shows the stored error text instead.
Imports InovarProfissionalDAL.DAL
Imports System.Data
Imports InovarMais.Core
Imports InovarMais.Core.Web
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Extensions
Imports Relatorios.Profissional
Imports InovarMais.Core.Shared
Imports InovarDal.DataStructRegular
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports System.Linq
Imports InovarAlunos
Imports Telerik.Reporting
Public Class P014b
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed on to PublishWithFileName; Print(send) sets it, and the parameterless Print uses
    ''' True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Output of the last publish, whichever format was chosen; it is returned by the PDF property.
    ''' </summary>
    Private _pdf As Byte()
    Private _MyApp As ApplicationHelper
    Dim ServicoTurma As New InovarProfissionalDAL.DAL.TurmaService()
    Dim ServicoImpressoes As New InovarProfissionalDAL.DAL.ImpressoesService
    Dim ServicoCurso As New InovarProfissionalDAL.DAL.CursoService
    ''' <summary>
    ''' _ListaNotas holds one "#"-separated header entry per grade column, and fields 1, 3 and 4 are
    ''' read as subject, module and grade. _ListaTFinal holds the year-class ids used for the
    ''' current class. All of these are shared between GeraMapa, GetListaDisciplinas and the service
    ''' calls, and are cleared for each class.
    ''' </summary>
    Dim _ListaDisciplinas As New List(Of String), _ListaNotas As New List(Of String), _Turmas As New List(Of Integer), _ListaTFinal As New List(Of Integer)
    Dim _DataInicio As DateTime = Nothing, _DataFim As DateTime = Nothing, _DataInicioFaltas As DateTime = Nothing, _DataFimFaltas As DateTime = Nothing
    Dim _TodosAlunos As Boolean = False
    Dim _LFaltas As List(Of Integer) = New List(Of Integer)
    Dim _ConfigOrdemNAturalModulos As Boolean = False
    Dim _IDDaEscola As Integer = 0
    Dim _OrdemPautaAlfabetica As Boolean = False
    Dim _NumPautaTurmaProcesso As Boolean = False
    Dim _LogotiposRelatoriosDataTable As New DataTable
    Dim _EscolaNomeEscolaImpressao As String = ""
    Dim _AnoLectivoTexto As String = ""
    Dim _EscolaConcelhoFreguesiaImprimir As String = ""
    Dim _EscolaNomeCargoOrgaoGestao As String = ""
    Dim _LicenciadoNosRelatorios As String = ""
    Dim _NomeEmpresaNosRelatorios As String = ""
    Dim _MostraLicencaNosRelatorios As Boolean = False
    Dim _IncluirNotasEquivalencia As Boolean = False
    Dim _ImpEmWord As Boolean = False
    Dim _ImpEmExcel As Boolean = False
    Dim _MostraAverbamento As Boolean = False
    ''' <summary>
    ''' Default teacher title; Print replaces it when the school's NIF is in the business-context
    ''' list, and GetFooterDataPautaFrequencia uses it without the trailing colon.
    ''' </summary>
    Dim _TituloDT As String = "O(A) Diretor(a) de Turma:"
    Dim _AnoCurricular123 As Boolean = False
    Dim _ImpModulosFinaisSemNotas As Boolean = False
    Dim _SemRegistoFaltas As Boolean = False
    Dim _IncluirFCT As Boolean = False
    Dim _extensao = ""
    Dim _tipo As DownloadContentType
    Dim _session As SessionHelper = SessionHelper.GetFromSession()
    Dim _ApenasFaltasAnoLetivo As Boolean
    Dim _EscondeNomeAluno As Boolean = False
    ''' <summary>
    ''' Set by GeraMapa on failure and checked by MostraResultados; while it holds any non-blank
    ''' text, nothing is published.
    ''' </summary>
    Dim _ErroBarraProgresso As String = ""

    ''' <summary>
    ''' Signature block data for one class, filled by GetFooterDataPautaFrequencia and copied onto
    ''' the report builder.
    ''' </summary>
    Private Class FooterDataPautaFrequencia
        Property TituloSecretario As String
        Property Secretario As String
        Property TituloDocente As String
        Property DT As String
        Property OrgaoGestao As String
        Property NomeOrgaoGestao As String
        Property EscondeData As Boolean
        Property EscondeDiretor As Boolean
        Property EscondeDT As Boolean
        Property EscondeSecretario As Boolean
        Property EscondeDC As Boolean
        Property NomeDC As String
    End Class

    Public Sub New(ByVal nomeMenu As String)
        MyBase.New()
        NomeOriginalBotao = "P014b"
        Me.ButtonText = (New InovarProfissionalDAL.DAL.EscolaService).DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        ButtonToolTip = "Pauta de avaliação global"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Collects the state that GeraMapa later needs, because the background task only reads fields.
    ''' It also assigns _MyApp, which GetFooterDataPautaFrequencia depends on, so this must run
    ''' before any sheet is produced.
    ''' </summary>
    Public Overloads Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Dim _MyApp As ApplicationHelper = ApplicationHelper.GetFromApplication
        Me._MyApp = _MyApp

        Dim _CurrentHelper As SessionHelper = SessionHelper.GetFromSession()
        _Turmas = New List(Of Integer)

        ' When no class list was chosen but a single class is set, that class becomes the list, so
        ' the loop below still finds one id.
        If _session.Report.Turmas.Count = 0 AndAlso _session.Report.FK_Turma <> 0 Then
            _session.Report.Turmas.Add(_session.Report.FK_Turma, _session.Report.Nome_Turma)
        End If

        ' Duplicate ids are skipped, so a class selected twice is printed once.
        For Each it As KeyValuePair(Of Integer, String) In _CurrentHelper.Report.Turmas
            If Not _Turmas.Contains(it.Key) Then _Turmas.Add(it.Key)
        Next
        ' Reset on every run so that options from an earlier print do not carry over before the
        ' form supplies new ones.
        _ListaDisciplinas = New List(Of String)
        _ListaNotas = New List(Of String)
        _ListaTFinal = New List(Of Integer)
        _DataInicio = Nothing
        _DataFim = Nothing
        _TodosAlunos = False
        _LFaltas = New List(Of Integer)

        _ConfigOrdemNAturalModulos = _MyApp.Config_profissional.ConfigOrdemNAturalModulos
        _IDDaEscola = _MyApp.Escola.ID
        _OrdemPautaAlfabetica = _MyApp.Config_profissional.OrdenarPautaAlfabeticamente
        _NumPautaTurmaProcesso = _MyApp.Config_profissional.NumPautaTurmaProcesso
        _LogotiposRelatoriosDataTable = _MyApp.Escola_Profissional.LogotiposRelatoriosDataTable
        _EscolaNomeEscolaImpressao = _MyApp.Escola_Profissional.NomeImpressao
        _AnoLectivoTexto = _CurrentHelper.AnoLectivoProfissional.AnoLectivoTexto
        _EscolaConcelhoFreguesiaImprimir = _MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        _EscolaNomeCargoOrgaoGestao = _MyApp.Escola.TipoOrgaoGestao
        _LicenciadoNosRelatorios = _MyApp.Config_profissional.LicenciadoNosRelatorios
        _NomeEmpresaNosRelatorios = _MyApp.Config_profissional.NomeEmpresaNosRelatorios
        _MostraLicencaNosRelatorios = _MyApp.Config_profissional.MostraLicencaNosRelatorios
        _AnoCurricular123 = _MyApp.Config_profissional.AnoCurricular123
        ' Schools whose NIF is in this list get a different title for the class teacher on the
        ' signatures.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial().Contains(_MyApp.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a):"
        End If

        Dim opcoesForm As JEscolherDadosP014b = New JEscolherDadosP014b


        Dim IsPeriodoActivo3 As Boolean = False

        ' Semester schools read the active moment from the first selected class's evaluation
        ' configuration, and without a configuration the flag stays False. Other schools compare
        ' the active period of the school year with 3.
        If Vars.SingularCases.EscolaUsaSemestres(_CurrentHelper.AnoLectivoProfissional.AnoLectivoInteiro) Then
            Dim momentoatualHelper = New MomentosDeAvaliacaoHelper(_Turmas.FirstOrDefault(), InovarMais.Core.Shared.AppItem.Profissional)
            If momentoatualHelper.HasConfig Then
                IsPeriodoActivo3 = (momentoatualHelper.GetMomentoAtivo.PeriodoClassico = 3)
            End If
        Else
            IsPeriodoActivo3 = _CurrentHelper.AnoLectivoProfissional.AnoLectivoPeriodoActivo = 3
        End If

        opcoesForm.PopulateForm(IsPeriodoActivo3)

        ' The form calls ImprimeMapa with the user's choices; nothing is generated until that
        ' happens.
        opcoesForm.PodeImprimir = AddressOf ImprimeMapa
        opcoesForm.ShowDialog()
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded value is first set to False, so that only Turma and Turmas are
    ''' reported as needed.
    ''' </summary>
    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            Dim _NeedTypes As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
            For Each p As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                _NeedTypes.Item(p) = False
            Next
            _NeedTypes(ReportDataNeeded.Turma) = True
            _NeedTypes(ReportDataNeeded.Turmas) = True

            Return _NeedTypes
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.EnsinoProfissional}
        End Get
    End Property


    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Convenience overload that always sends the result.
    ''' </summary>
    Public Overloads Sub Print()
        Print(True)
    End Sub

    ''' <summary>
    ''' Runs when the options form confirms. It copies every option into fields for the background
    ''' task, then picks the output type, where Word takes precedence over Excel and PDF is the
    ''' fallback.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal TodosAlunos As Boolean, ByVal LFaltas As List(Of Integer), ByVal ApenasTurmaAtual As Boolean, ByVal IncluirNotasEquivalencia As Boolean, ByVal EmWord As Boolean, ByVal ImpEmExcel As Boolean, ByVal MostraAverbamento As Boolean, ByVal ApenasFaltasAnoLetivo As Boolean, ModulosFinaisSemNotas As Boolean, SemRegistoFaltas As Boolean, IncluirFCT As Boolean, EscondeNomeAluno As Boolean)
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor
        Dim currentHelper As SessionHelper = SessionHelper.GetFromSession()
        ' With no class ids there is nothing to print, so a warning is shown and no task is
        ' started.
        If IsNothing(_Turmas) OrElse Not _Turmas.Any() Then
            MyMsg.W("Não indicou a turma.", "Impressões")
            Exit Sub
        End If

        _TodosAlunos = TodosAlunos
        _LFaltas = LFaltas

        _IncluirNotasEquivalencia = IncluirNotasEquivalencia
        _ImpEmWord = EmWord
        _ImpEmExcel = ImpEmExcel
        _MostraAverbamento = MostraAverbamento
        _ImpModulosFinaisSemNotas = ModulosFinaisSemNotas
        _SemRegistoFaltas = SemRegistoFaltas
        _IncluirFCT = IncluirFCT
        _ApenasFaltasAnoLetivo = ApenasFaltasAnoLetivo
        _EscondeNomeAluno = EscondeNomeAluno

        If EmWord Then
            _tipo = DownloadContentType.Word
            _extensao = ".docx"
        ElseIf ImpEmExcel Then
            _tipo = DownloadContentType.Excel
            _extensao = ".xlsx"
        Else
            _tipo = DownloadContentType.Pdf
            _extensao = ".pdf"
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
        ' GeraMapa runs first and MostraResultados runs after it; GeraMapa's Finally block marks
        ' the task as finished.
        MyBase.StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300, "", Nothing)
    End Sub

    ''' <summary>
    ''' Builds _ListaDisciplinas as "Pk#Sigla#Componente" keys sorted by each subject's Ordem, and
    ''' appends the year-class ids used to _ListaTFinal. A year id of 0 is skipped. Discipline 323
    ''' is left out unless _IncluirFCT is set.
    ''' </summary>
    Private Sub GetListaDisciplinas(ByVal IDTurma1Ano As Integer, ByVal IDTurma2Ano As Integer, IDTurma3Ano As Integer)
        Dim ParesNomeOrders As New List(Of Tuple(Of String, Integer))
        _ListaTFinal.Add(IDTurma1Ano)

        ' The first year is added without a duplicate check, so every subject of that year
        ' appears.
        For Each dr As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma1Ano, 1, False)
            If _IncluirFCT Then
                ParesNomeOrders.Add(Tuple.Create(dr.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(dr.NomeAbreviado) & "#" & dr.ID_ComponenteFormacao, dr.Ordem))
            Else
                If dr.Pk_Disciplina <> 323 Then
                    ParesNomeOrders.Add(Tuple.Create(dr.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(dr.NomeAbreviado) & "#" & dr.ID_ComponenteFormacao, dr.Ordem))
                End If
            End If
        Next

        If IDTurma2Ano <> 0 Then
            _ListaTFinal.Add(IDTurma2Ano)
            For Each dr As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma2Ano, 1, False)
                Dim evaluation As String = dr.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(dr.NomeAbreviado) & "#" & dr.ID_ComponenteFormacao
                If _IncluirFCT Then
                    ' Each key has the form "Pk#Sigla#Componente". A later year only adds a key
                    ' that is not already listed, so the first year's Ordem wins.
                    If ParesNomeOrders.Where(Function(x) x.Item1 = evaluation).Count = 0 Then
                        ParesNomeOrders.Add(Tuple.Create(evaluation, dr.Ordem))
                    End If
                Else
                    If dr.Pk_Disciplina <> 323 Then
                        If ParesNomeOrders.Where(Function(x) x.Item1 = evaluation).Count = 0 Then
                            ParesNomeOrders.Add(Tuple.Create(evaluation, dr.Ordem))
                        End If
                    End If
                End If
            Next
        End If

        If IDTurma3Ano <> 0 Then
            _ListaTFinal.Add(IDTurma3Ano)
            For Each dr As InovarProfissionalDAL.DALDTOs.DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma3Ano, 1, False)
                Dim evaluation As String = dr.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(dr.NomeAbreviado) & "#" & dr.ID_ComponenteFormacao
                If _IncluirFCT Then
                    If ParesNomeOrders.Where(Function(x) x.Item1 = evaluation).Count = 0 Then
                        ParesNomeOrders.Add(Tuple.Create(evaluation, dr.Ordem))
                    End If
                Else
                    If dr.Pk_Disciplina <> 323 Then
                        If ParesNomeOrders.Where(Function(x) x.Item1 = evaluation).Count = 0 Then
                            ParesNomeOrders.Add(Tuple.Create(evaluation, dr.Ordem))
                        End If
                    End If
                End If
            Next
        End If
        ' LINQ OrderBy is stable, so subjects with equal Ordem keep the order in which they were
        ' added, with the first year's subjects before the later years'.
        For Each exl As Tuple(Of String, Integer) In ParesNomeOrders.OrderBy(Function(x) x.Item2)
            _ListaDisciplinas.Add(exl.Item1)
        Next
    End Sub

    ''' <summary>
    ''' Produces the pages for each selected class. Returning early inside the Try still runs
    ''' Finally, so the task is always marked finished, and the error text left in
    ''' _ErroBarraProgresso stops publishing.
    ''' </summary>
    Private Sub GeraMapa()
        _ErroBarraProgresso = ""
        Try
            Dim LI3Turmas As List(Of Integer)

            For Each i As Integer In _Turmas

                _ListaTFinal.Clear() ' Limpar lista para nao somar varios intituladototal1, 2 e 3 ano pois pode gera mais paginas e da erro.
                _ListaDisciplinas.Clear()
                _ListaNotas.Clear()

                ' The result is read at indexes 0, 1 and 2, so it must have at least three
                ' entries.
                LI3Turmas = ServicoTurma.DaLista3TurmasCurso(i, _IDDaEscola)

                Dim IDTurma1Ano As Integer = LI3Turmas.Item(0)
                Dim IDTurma2Ano As Integer = LI3Turmas.Item(1)
                Dim IDTurma3Ano As Integer = LI3Turmas.Item(2)

                ' A year-class id greater than the selected class id is treated as absent (0), so
                ' GetListaDisciplinas leaves it out.
                If IDTurma2Ano > i Then
                    IDTurma2Ano = 0
                End If
                If IDTurma3Ano > i Then
                    IDTurma3Ano = 0
                End If

                Dim obj1Turma As New InovarProfissionalDAL.DAL.Turma(IDTurma1Ano)
                Dim obj1AnoLectivo As New InovarProfissionalDAL.DAL.AnoLectivo(InovarProfissionalDAL.DAL.AnoLectivo.Columns.Ano, obj1Turma.AnoLectivo)

                ' A missing first-period start stops the whole run, including any classes that
                ' were not yet processed.
                If Not obj1AnoLectivo.P1DataInicioHasValue Then
                    _ErroBarraProgresso = "Não foi definida a Data de Inicio do 1º Período do 1º Ano Lectivo."
                    Exit Sub
                Else
                    _DataInicio = obj1AnoLectivo.P1DataInicio
                End If

                ' Absences are counted either from the current school year's first period or from
                ' the first year's start, as the form chose.
                If _ApenasFaltasAnoLetivo Then
                    _DataInicioFaltas = _session.AnoLectivoProfissional.AnoLectivoInicio1Periodo
                Else
                    _DataInicioFaltas = _DataInicio
                End If

                If _session.AnoLectivoProfissional.AnoLectivoFim3Periodo = Nothing Then
                    _ErroBarraProgresso = "Não foi definida a Data de Termo do Período para o Ano Lectivo Actual."
                    Exit Sub
                Else
                    ' The end date is 31 August of the year after AnoLectivoInteiro, once the
                    ' current year's third-period end is known to be set.
                    _DataFim = New Date(_session.AnoLectivoProfissional.AnoLectivoInteiro + 1, 8, 31).Date
                End If

                _DataFimFaltas = _DataFim

                GetListaDisciplinas(IDTurma1Ano, IDTurma2Ano, IDTurma3Ano)


                Dim AnoInicioFimCurso As String = ServicoTurma.DaAnoInicioFimCurso(i)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(i)
                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(i, _AnoCurricular123)

                _ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas_014b(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, True, _ConfigOrdemNAturalModulos, _IncluirNotasEquivalencia, _ImpModulosFinaisSemNotas, _IncluirFCT)

                ' Removes header entries containing "#Flts#" before the list is passed to the
                ' table builder below.
                If _SemRegistoFaltas Then
                    _ListaNotas.RemoveAll(Function(x) x.Contains("#Flts#"))
                End If
                Dim DT As DataTable = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica_014b(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, _DataInicioFaltas.Date, _DataFimFaltas.Date, _ConfigOrdemNAturalModulos, _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _LFaltas, _IncluirNotasEquivalencia, _MostraAverbamento, False, _ImpModulosFinaisSemNotas, _EscondeNomeAluno, 0)
                ' An empty table skips this class and the loop goes on with the remaining ones.
                ' No error text is set, so pages already added are still published.
                If DT.Rows.Count = 0 Then
                    Continue For
                End If

                ' Tratar aqui se vai mostrar todos ou só os da turma, visto aqui se ainda ter o total de colunas pendente e actual.
                If Not _TodosAlunos Then
                    Dim ListaALunos = ServicoTurma.DaListaAlunosTurma(i)

                    Dim LDT As New List(Of DataRow)

                    Dim ListNomeTurmas = ListaALunos.Select(Function(x) x.NomeAluno).Distinct.ToList
                    Dim ListaProcessoTurma = ListaALunos.Select(Function(x) x.Processo).Distinct.ToList
                    Dim ListaNumOrdem = ListaALunos.Select(Function(x) x.NumOrdem).Distinct.ToList
                    ' Rows are collected first and removed afterwards, since removing from DT.Rows
                    ' while enumerating it would break the For Each.
                    For Each dr As DataRow In DT.Rows

                        If _EscondeNomeAluno Then
                            If _NumPautaTurmaProcesso Then
                                If Not ListaProcessoTurma.Contains(CInt(CStr(dr.Try("NumProcesso", 0)))) Then
                                    LDT.Add(dr)
                                End If
                            Else
                                If Not ListaNumOrdem.Contains(CInt(CStr(dr.Try("NumProcesso", 0)))) Then
                                    LDT.Add(dr)
                                End If
                            End If
                        Else
                            If Not ListNomeTurmas.Contains(dr.Try("Nome", "")) Then
                                LDT.Add(dr)
                            End If
                        End If

                    Next

                    For q As Integer = 0 To LDT.Count - 1
                        DT.Rows.Remove(LDT(q))
                    Next
                    DT.AcceptChanges()

                End If

                ' Side table keyed by NumProcesso that keeps each student's Campo1. Campo1 is
                ' removed from DT so that it is not counted as a grade column, and
                ' TrataAverbamento puts it back on each page.
                Dim DTAverbamento As New DataTable
                DTAverbamento.Columns.Add("NumProcesso", GetType(Integer))
                DTAverbamento.Columns.Add("Campo1", GetType(String))
                DTAverbamento.AcceptChanges()

                If _MostraAverbamento Then
                    For Each dr As DataRow In DT.Rows
                        DTAverbamento.Rows.Add(dr("NumProcesso"), dr("Campo1"))
                    Next

                    DTAverbamento.AcceptChanges()
                    DT.Columns.Remove("Campo1")
                    DT.AcceptChanges()
                End If

                ' Column limits per page; all four drop by 2 when the averbamento column is shown.
                Dim p1 As Integer = 46 'Pendentes1Pagina e maximos
                Dim p2 As Integer = 48 'Pendentes2Pagina e maximos
                Dim p3 As Integer = 49 'Pendentes3Pagina e maximos
                Dim p4 As Integer = 45 'Efectivas1Pagina e maximos

                If _MostraAverbamento Then
                    p1 = 44
                    p2 = 46
                    p3 = 47
                    p4 = 43
                End If

                ' The first two columns are not grades, so grade columns are Campo3 through
                ' Campo(TNota+2).
                Dim TNota As Integer = DT.Columns.Count - 2
                Dim a As Integer = 0 'Ver quantas paginas da ao todos
                ' Fits on one page. For example, with TNota 40 the loop adds Campo43 to Campo48
                ' filled with "--", and six filler entries "0##0##", which split into blank header
                ' fields. When the loop ends, a has the value p2 + 1.
                If TNota <= p1 Then ' Se so contiver 1 pagina/curso acrescenta imprime logo
                    For a = TNota + 3 To p2
                        DT.Columns.Add("Campo" & a, GetType(String))
                        DT.AcceptChanges()
                        For Each dr As DataRow In DT.Rows
                            dr("Campo" & a) = "--"
                            dr.AcceptChanges()
                        Next
                        _ListaNotas.Add("0##0##")
                    Next

                    If _MostraAverbamento Then
                        TrataAverbamento(DT, DTAverbamento)
                    End If
                    ImprimePautaAvaliacaoPeriodica(DT, _ListaNotas, i, NomeTurma, AnoInicioFimCurso, NomeCurso)
                Else
                    ' For example, TNota 60 with p1 46 gives 2 pages; only page keys up to
                    ' NPaginas are used, so more than 6 pages would not all print.
                    Dim NPaginas As Integer = Utils.CInteger(Math.Ceiling(TNota / p1))

                    ' Column number where each page starts. Columns from that start through start
                    ' plus p1 are kept. Without averbamento, page 2 keeps Campo49 onwards.
                    Dim DicQtColunasPorPagina As New Dictionary(Of Integer, Integer)
                    DicQtColunasPorPagina.Add(1, 3)
                    DicQtColunasPorPagina.Add(2, If(_MostraAverbamento, 47, 49))
                    DicQtColunasPorPagina.Add(3, If(_MostraAverbamento, 91, 95))
                    DicQtColunasPorPagina.Add(4, If(_MostraAverbamento, 135, 141))
                    DicQtColunasPorPagina.Add(5, If(_MostraAverbamento, 179, 187))
                    DicQtColunasPorPagina.Add(6, If(_MostraAverbamento, 223, 233))

                    For Each il As Integer In DicQtColunasPorPagina.Keys
                        If il <= NPaginas Then
                            ' Every page works on its own copy, so DT keeps all of its columns for
                            ' the next page.
                            Dim DT2 As DataTable = DT.Copy
                            Dim COlRemover As New List(Of String)
                            For c = 3 To TNota + 2
                                If c < DicQtColunasPorPagina(il) Or c > DicQtColunasPorPagina(il) + p1 Then
                                    DT2.Columns.Remove("Campo" & c)
                                End If
                            Next
                            DT2.AcceptChanges()

                            ' a is still 0 in this branch, so the kept columns are always renamed
                            ' from Campo3 upwards in their current order.
                            If Not a = 1 Then
                                For c = 2 To DT2.Columns.Count - 1
                                    DT2.Columns(c).ColumnName = "Campo" & c + 1
                                Next
                                DT2.AcceptChanges()
                            End If
                            ' Pads the page up to Campo48 (p2) with "--". For example, 16 columns
                            ' after renaming gives Campo17 to Campo48.
                            For c = DT2.Columns.Count + 1 To p2 'para completar com pontos nas linhas que faltam notas
                                DT2.Columns.Add("Campo" & c, GetType(String))
                                DT2.AcceptChanges()
                                For Each dr As DataRow In DT2.Rows
                                    dr("Campo" & c) = "--"
                                    dr.AcceptChanges()
                                Next
                            Next

                            ' Takes p4 + 1 header entries (46, or 44 with averbamento) from the
                            ' front of the shared _ListaNotas. Once it is empty, RemoveAt throws
                            ' and a blank filler entry is used, so each page gets a full header
                            ' list.
                            For e = 0 To p4
                                Try
                                    COlRemover.Add(_ListaNotas(0))
                                    _ListaNotas.RemoveAt(0)
                                Catch ex As Exception
                                    COlRemover.Add("0##0##")
                                End Try
                            Next

                            If _MostraAverbamento Then
                                TrataAverbamento(DT2, DTAverbamento)
                            End If
                            ImprimePautaAvaliacaoPeriodica(DT2, COlRemover, i, NomeTurma, AnoInicioFimCurso, NomeCurso) 'Imprime Paginas Com Notas do Aluno
                        End If
                    Next
                End If

            Next

        Catch ex As Exception
            _ErroBarraProgresso = ex.ToString
            Exit Sub
        Finally
            MyBase.SetAsyncTaskAsFinished()
        End Try

    End Sub

    ''' <summary>
    ''' Runs after GeraMapa. Any error text is shown in place of output; otherwise all pages added
    ''' during the run are published in the chosen format.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        _pdf = PublishWithFileName(_send, _tipo, CStr(_extensao), NomeReduzidoRelatorio, False)

        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default

    End Sub

    ''' <summary>
    ''' Adds one report page. It builds the title and signature data, turns the header entries into
    ''' the Disciplina, Modulo and Nota properties, and binds DT as the page's rows.
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodica(ByVal DT As DataTable, ByVal ListaNotas As List(Of String), ByVal IDTurma As Integer, ByVal NomeTurma As String, AnoInicioFim As String, NomeCurso As String)
        Dim ServicoUtils As New InovarServices.GLOBAL_.UtilService

        Dim footerData As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(IDTurma)

        Dim c As New P14.Construtor()
        c.NomeEscola = _EscolaNomeEscolaImpressao
        c.NomeCurso = NomeCurso
        c.AnoInicioFim = AnoInicioFim
        c.NomeTurma = NomeTurma
        c.AnoLetivo = _AnoLectivoTexto
        c.LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir
        c.CargoDireccao = footerData.OrgaoGestao
        c.NomeDireccao = footerData.NomeOrgaoGestao
        c.TituloDT = footerData.TituloDocente
        c.NomeDT = footerData.DT
        c.TituloSecretario = footerData.TituloSecretario
        c.NomeSecretario = footerData.Secretario
        c.TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", "")
        c.NomeMod = "Mod. P014b"

        c.EscondeSecretario = footerData.EscondeSecretario
        c.EscondeDT = footerData.EscondeDT
        c.EscondeDiretor = footerData.EscondeDiretor
        c.EscondeDC = footerData.EscondeDC
        c.NomeDC = footerData.NomeDC

        c.Legenda = ReportingHelper.GetLegenda_P014()

        Dim dic As Dictionary(Of String, Object) = New Dictionary(Of String, Object)
        ' Keys use i + 3 so that the first entry matches the first grade column, Campo3. An entry
        ' with fewer than five "#" fields stops adding at the missing field, and the exception is
        ' discarded.
        For i As Integer = 0 To ListaNotas.Count - 1
            Dim DadosNota As String() = Split(ListaNotas(i), "#")
            Try
                dic.Add("Disciplina" & i + 3 & "", DadosNota(1))
                dic.Add("Modulo" & i + 3, DadosNota(3))
                dic.Add("Nota" & i + 3, DadosNota(4))
                ' Marked when the entry contains "#Flts#", "#FJ#" or "#FI#".
                dic.Add("ComFaltaNota" & i + 3, ListaNotas(i).Contains("#Flts#") OrElse ListaNotas(i).Contains("#FJ#") OrElse ListaNotas(i).Contains("#FI#"))
            Catch ex As Exception
            End Try
        Next


        Dim head As New P14.Cabecalho
        ServicoUtils.SetValuesOfDictionaryTo(dic, head)

        ' Excel output builds the report with the second modifier setting.
        Dim usar2modificadores As Boolean = _tipo = DownloadContentType.Excel

        ' With averbamento the report uses the Caracterizacao layout, which shows the Campo1
        ' column added back by TrataAverbamento.
        Dim r As New P14(c, If(_MostraAverbamento, P14.TipoRelatorio.Caracterizacao, P14.TipoRelatorio.Normal), usar2modificadores)
        r.SetToReport(DT, head)

        AddPage(r, _tipo, False)
    End Sub

    ''' <summary>
    ''' Returns an empty footer for id 0. Otherwise each title falls back to a default when the
    ''' class's print configuration leaves it blank, and the Esconde flags are the negation of the
    ''' configuration's "active" switches. It reads _MyApp, which Print sets.
    ''' </summary>
    Private Function GetFooterDataPautaFrequencia(ByVal pkTurma As Integer) As FooterDataPautaFrequencia
        If pkTurma = 0 Then Return New FooterDataPautaFrequencia

        Dim ServicoTurma As New InovarServices.EnsinoBasico.TurmaService
        Dim ServicoUtils As InovarServices.GLOBAL_.UtilService = New InovarServices.GLOBAL_.UtilService
        Dim ConfigTurmaImpressao As ConfigTurmaImpressao = CType(New InovarServices.DadosExtraTurmaProfissionalService(), InovarServices.IDadosExtraTurmaService).Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)

        Dim nomeDC As String = New InovarProfissionalDAL.DAL.TurmaWebService().DaNomeDirectorCursoTurma(pkTurma, True)


        Dim ret As New FooterDataPautaFrequencia

        ret.EscondeDC = False
        ret.NomeDC = If(Not String.IsNullOrWhiteSpace(nomeDC), ServicoUtils.ReduzNomeEColocaPriLetraMaiuscula(nomeDC), "")
        Dim directorTurma = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)
        ' If no teacher or secretary record is found, DT and Secretario stay Nothing.
        If directorTurma IsNot Nothing Then
            ret.DT = If(Not String.IsNullOrWhiteSpace(directorTurma.diretorTurmaNome), ServicoUtils.ReduzNomeEColocaPriLetraMaiuscula(directorTurma.diretorTurmaNome), "")
            ret.Secretario = If(Not String.IsNullOrWhiteSpace(directorTurma.secretarioNome), ServicoUtils.ReduzNomeEColocaPriLetraMaiuscula(directorTurma.secretarioNome), "")
        End If

        ret.TituloSecretario = If(Not String.IsNullOrWhiteSpace(ConfigTurmaImpressao.Secretario), "O(A) " & ConfigTurmaImpressao.Secretario, "O(A) Secretário(a)")
        ret.TituloDocente = If(Not String.IsNullOrWhiteSpace(ConfigTurmaImpressao.DT), ConfigTurmaImpressao.DT, _TituloDT.TrimEnd(":"c))
        ret.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(ConfigTurmaImpressao.Diretor), ConfigTurmaImpressao.Diretor, "O(A) " & _MyApp.Escola.TipoOrgaoGestao)
        ret.NomeOrgaoGestao = ServicoUtils.ReduzNomeEColocaPriLetraMaiuscula(_MyApp.Escola.NomeOrgaoGestao)

        ret.EscondeData = Not ConfigTurmaImpressao.DataAtiva
        ret.EscondeDiretor = Not ConfigTurmaImpressao.DiretorAtivo
        ret.EscondeDT = Not ConfigTurmaImpressao.DTAtivo
        ret.EscondeSecretario = Not ConfigTurmaImpressao.SecretarioAtivo

        Return ret
    End Function

    ''' <summary>
    ''' Adds Campo1 back to a page table and fills each row from the side table by NumProcesso. The
    ''' first matching row supplies the value.
    ''' </summary>
    Private Sub TrataAverbamento(ByVal DT As DataTable, ByVal DTAverbamento As DataTable)
        DT.Columns.Add("Campo1", GetType(String))
        For Each dr As DataRow In DT.Rows
            Dim AddAlLinha As DataRow() = DTAverbamento.Select("NumProcesso = " & Utils.CInteger(dr("NumProcesso")) & "")
            If Not AddAlLinha Is Nothing Then
                dr("Campo1") = AddAlLinha(0)("Campo1")
                dr.AcceptChanges()
            End If
        Next
    End Sub

End Class
