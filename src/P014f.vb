' Builds an evaluation sheet of grades recorded between two dates for one or more selected
' classes, as PDF, Word or Excel. Print collects school texts, configuration flags and the
' selected class IDs into fields and opens a dialog whose PodeImprimir callback is
' ImprimeMapa014f. That callback stores the chosen options and output format and starts GeraMapa
' as an async task, with MostraResultados run after it. For each class, GeraMapa resolves up to
' three year classes, builds subject keys with GetListaDisciplinas, fetches the grade strings and
' a DataTable, and cuts the columns into pages. ImprimePautaAvaliacaoPeriodica then adds each page
' through AddPage. The lists _ListaDisciplinas, _ListaNotas and _ListaTFinal are shared across
' these methods and are reset for each class.
Imports Relatorios.Profissional
Imports InovarProfissionalDAL.DAL
Imports InovarServices
Imports Gizmox.WebGUI.Forms
Imports i9.Services.Reports
Imports InovarAlunos.EmbeddedResources
Imports EnsinoBasico.Vars
Imports InovarServices.EnsinoBasico
Imports InovarProfissionalDAL.DALDTOs
Imports InovarDal
Imports InovarMais.Core.Shared
Imports i9.Services.ButtonExport

''' <summary>
''' Through its IAmReportButton members, the button asks for a class (Turma/Turmas), applies only to
''' professional courses, and exposes the bytes of its last publish through PDF.
''' </summary>
Public Class P014f
    Inherits ButtonReport_Profissional_Telerik
    Implements IAmReportButton


    ''' <summary>
    ''' Set by Print and passed on to PublishWithFileName in MostraResultados.
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Stays Nothing until MostraResultados publishes without an error. The PDF property returns it
    ''' even when the format is Word or Excel.
    ''' </summary>
    Private _pdf As Byte()
    Private _MyApp As ApplicationHelper
    Private ServicoTurma As InovarProfissionalDAL.DAL.TurmaService = New InovarProfissionalDAL.DAL.TurmaService
    Private ServicoImpressoes As InovarProfissionalDAL.DAL.ImpressoesService = New InovarProfissionalDAL.DAL.ImpressoesService
    Private ServicoCurso As InovarProfissionalDAL.DAL.CursoService = New InovarProfissionalDAL.DAL.CursoService
    ''' <summary>
    ''' Subject keys shaped as "Pk_Disciplina#treated sigla#ID_ComponenteFormacao", ordered by
    ''' Ordem. Both service calls in GeraMapa receive it.
    ''' </summary>
    Private _ListaDisciplinas As New List(Of String)
    ''' <summary>
    ''' '#'-separated grade entries. ImprimePautaAvaliacaoPeriodica reads fields 1, 3 and 4 as
    ''' subject, module and grade. Position j describes column Campo(j+3), which is why padding
    ''' appends "0##0##" placeholders.
    ''' </summary>
    Private _ListaNotas As New List(Of String)
    ''' <summary>
    ''' Distinct selected class IDs, in the order the session lists them.
    ''' </summary>
    Private _Turmas As New List(Of Int32)
    ''' <summary>
    ''' The nonzero year-class IDs that GetListaDisciplinas appended, in year order. GeraMapa clears
    ''' it before each class.
    ''' </summary>
    Private _ListaTFinal As New List(Of Int32)
    Private _DataInicio As DateTime = Nothing
    Private _DataFim As DateTime = Nothing
    Private _TodosAlunos As Boolean = False
    ''' <summary>
    ''' Only its Count &gt; 0 reaches the grade-list call, as a flag. The whole list goes to the
    ''' table call.
    ''' </summary>
    Private _LFaltas As New List(Of Int32)
    Private _ConfigOrdemNAturalModulos As Boolean = False
    Private _IDDaEscola As Int32 = 0
    Private _OrdemPautaAlfabetica As Boolean = False
    Private _NumPautaTurmaProcesso As Boolean = False
    Private _LogotiposRelatoriosDataTable As New Data.DataTable
    Private _EscolaNomeEscolaImpressao As String = ""
    Private _AnoLectivoTexto As String = ""
    Private _PeriodoAtivoTexto As String = ""
    Private _EscolaConcelhoFreguesiaImprimir As String = ""
    Private _EscolaNomeCargoOrgaoGestao As String = ""
    Private _LicenciadoNosRelatorios As String = ""
    Private _NomeEmpresaNosRelatorios As String = ""
    Private _MostraLicencaNosRelatorios As Boolean = False
    Private _IncluirNotasEquivalencia As Boolean = False
    Private _ImprimirPeriodoAtivo As Boolean = False
    Private _ImpEmWord As Boolean = False
    Private _ImpEmExcel As Boolean = False
    Private _MostraAverbamento As Boolean = False
    ''' <summary>
    ''' Default footer title for the class director. Print swaps it for schools in the NIF list.
    ''' GetFooterDataPautaFrequencia trims the trailing colon.
    ''' </summary>
    Private _TituloDT As String = "O(A) Diretor(a) de Turma:"
    Private _AnoCurricular123 As Boolean = False
    Private _SemRegistoFaltas As Boolean = False
    Private _IncluirFCT As Boolean = False
    ''' <summary>
    ''' _extensao and _tipo are set together in ImprimeMapa014f and used both for each page and for
    ''' the final publish.
    ''' </summary>
    Private _extensao = ""
    Private _tipo As DownloadContentType
    Private _SoModulosAnosAnteriores As Boolean

    Private _EscondeNomeAluno As Boolean = False
    Private _TodosOsModulos As Boolean = False
    ''' <summary>
    ''' An empty or blank value means success. Any other text is shown by MostraResultados in place
    ''' of publishing.
    ''' </summary>
    Private _ErroBarraProgresso As String = ""


    ''' <summary>
    ''' Footer titles, names and visibility flags for one class. GetFooterDataPautaFrequencia fills
    ''' it, and ImprimePautaAvaliacaoPeriodica copies it into the report builder.
    ''' </summary>
    Private Class FooterDataPautaFrequencia

        Public Property TituloSecretario As String
        Public Property Secretario As String
        Public Property TituloDocente As String
        Public Property DT As String
        Public Property OrgaoGestao As String
        Public Property NomeOrgaoGestao As String
        Public Property EscondeData As Boolean
        Public Property EscondeDiretor As Boolean
        Public Property EscondeDT As Boolean
        Public Property EscondeSecretario As Boolean

    End Class

    ''' <summary>
    ''' NomeOriginalBotao must be set first because it is passed to the name lookup. ButtonText
    ''' later also serves as NomeReduzidoRelatorio, the published file name.
    ''' </summary>
    Public Sub New(nomeMenu As String)
        Me.NomeOriginalBotao = "P014f"
        Me.ButtonText = New InovarProfissionalDAL.DAL.EscolaService().DevolveNomeRelatorioComCertificado(nomeMenu, Me.NomeOriginalBotao, Me.NomeOriginalBotao)
        Me.ButtonToolTip = "Pauta de avaliação com notas entre datas"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    ''' <summary>
    ''' Generates nothing by itself. Output is produced only if the dialog invokes PodeImprimir.
    ''' Every run re-reads configuration and resets the per-run lists so that no earlier selection
    ''' carries over.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print

        _send = send

        Dim _MyApp As ApplicationHelper = ApplicationHelper.GetFromApplication
        Me._MyApp = _MyApp

        Dim _MySession As SessionHelper = SessionHelper.GetFromSession

        Me._Turmas = New List(Of Int32)
        ' When no class list exists but a single class is selected, that class is added to the
        ' session's own list, so the loop below sees exactly one class.
        If _MySession.Report.Turmas.Count = 0 AndAlso _MySession.Report.FK_Turma <> 0 Then
            _MySession.Report.Turmas.Add(_MySession.Report.FK_Turma, _MySession.Report.Nome_Turma)
        End If


        ' Repeated class IDs are skipped so each class yields its pages only once.
        For Each _Turma In _MySession.Report.Turmas
            If Not Me._Turmas.Contains(_Turma.Key) Then
                Me._Turmas.Add(_Turma.Key)
            End If
        Next

        Me._ListaDisciplinas = New List(Of String)
        Me._ListaNotas = New List(Of String)
        Me._ListaTFinal = New List(Of Integer)


        Me._DataInicio = Nothing
        Me._DataFim = Nothing
        Me._TodosAlunos = False
        Me._LFaltas = New List(Of Integer)
        Me._ConfigOrdemNAturalModulos = _MyApp.Config_profissional.ConfigOrdemNAturalModulos()
        Me._IDDaEscola = _MyApp.Escola.ID()
        Me._OrdemPautaAlfabetica = _MyApp.Config_profissional.OrdenarPautaAlfabeticamente()


        Me._NumPautaTurmaProcesso = _MyApp.Config_profissional.NumPautaTurmaProcesso

        Me._LogotiposRelatoriosDataTable = _MyApp.Escola_Profissional.LogotiposRelatoriosDataTable
        Me._EscolaNomeEscolaImpressao = _MyApp.Escola_Profissional.NomeImpressao
        Me._AnoLectivoTexto = _MySession.AnoLectivoProfissional.AnoLectivoTexto

        Me._EscolaConcelhoFreguesiaImprimir = _MyApp.Escola_Profissional.EscolaConcelhoFreguesiaImprimir
        Me._PeriodoAtivoTexto = _MySession.AnoLectivoProfissional.AnoLectivoPeriodoActivoTexto
        Me._EscolaNomeCargoOrgaoGestao = _MyApp.Escola.TipoOrgaoGestao
        Me._LicenciadoNosRelatorios = _MyApp.Config_profissional.LicenciadoNosRelatorios()
        Me._NomeEmpresaNosRelatorios = _MyApp.Config_profissional.NomeEmpresaNosRelatorios()
        Me._MostraLicencaNosRelatorios = _MyApp.Config_profissional.MostraLicencaNosRelatorios()
        Me._AnoCurricular123 = _MyApp.Config_profissional.AnoCurricular123()
        ' Schools whose NIF is in the shared list get a different footer title for the class
        ' director.
        If UtilsProfissional._ListaNIFsEscolasContextoEmpresarial.Contains(_MyApp.Escola_Profissional.NIF) Then
            _TituloDT = "O(A) Orientador(a) Educativo(a):"
        End If

        Dim frm As New JEscolherDadosP014f
        ' The dialog's date range covers one school year: for a year value Y, from 1 September of
        ' Y to 31 August of Y+1.
        frm.Data_Minima = CDateMinha("01-09-" & CStr(_MySession.AnoLectivoProfissional.AnoLectivoInteiro))
        frm.Data_Maxima = CDateMinha("31-08-" & CStr(_MySession.AnoLectivoProfissional.AnoLectivoInteiro + 1))

        Dim isPeriodoLective As Boolean = False
        ' Schools on semesters take the active period from the evaluation-moment configuration of
        ' the first selected class (0 when the list is empty). Other schools use the session's
        ' active period. Without a configuration, isPeriodoLective stays False.
        Dim IsSistemaSemestre As Boolean = Vars.SingularCases.EscolaUsaSemestres(_MySession.AnoLectivoProfissional.AnoLectivoInteiro())
        If IsSistemaSemestre Then
            Dim helper As New MomentosDeAvaliacaoHelper(Me._Turmas.FirstOrDefault, AppItem.ProfissionalAppItem)
            If helper.HasConfig Then
                isPeriodoLective = helper.GetMomentoAtivo().PeriodoClassico = 3 '3 é o nº do Lectivo
            End If
        Else
            isPeriodoLective = _MySession.AnoLectivoProfissional.AnoLectivoPeriodoActivo = 3 '3 é o nº do Lectivo
        End If

        frm.PopulateForm(isPeriodoLective)


        ' The thirteen type arguments must match ImprimeMapa014f's parameters in the same order;
        ' the dialog passes its booleans positionally.
        frm.PodeImprimir = New Action(Of DateTime, DateTime, List(Of Int32), Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean, Boolean)(AddressOf Me.ImprimeMapa014f)


        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Copies the dialog's choices into fields for GeraMapa, which runs later on the async task.
    ''' Word takes precedence if both Word and Excel are ticked; with neither ticked, the output is
    ''' PDF.
    ''' </summary>
    Private Sub ImprimeMapa014f(ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal LFaltas As List(Of Integer), ByVal IncluirNotasEquivalencia As Boolean, ByVal ImprimirPeriodo As Boolean, ByVal EmWord As Boolean, ByVal EmExcel As Boolean, ByVal SoModulosAnosAnteriores As Boolean, ByVal MostraAverbamento As Boolean, ByVal SemRegistoFaltas As Boolean, ByVal IncluirFCT As Boolean, ByVal EscondeNomeAluno As Boolean, ByVal TodosOsModulos As Boolean)

        Dim ServiciosTurmaWeb As New InovarProfissionalDAL.DAL.TurmaWebService

        Me.Cursor = Cursors.WaitCursor


        Dim MySession As SessionHelper = SessionHelper.GetFromSession
        Me._DataInicio = DataInicio
        Me._DataFim = DataFim
        Me._LFaltas = LFaltas
        Me._IncluirNotasEquivalencia = IncluirNotasEquivalencia
        Me._ImprimirPeriodoAtivo = ImprimirPeriodo
        Me._ImpEmWord = EmWord
        Me._ImpEmExcel = EmExcel
        Me._MostraAverbamento = MostraAverbamento
        Me._SemRegistoFaltas = SemRegistoFaltas
        Me._IncluirFCT = IncluirFCT

        ' Clears results left over from a previous print before the task starts.
        Me._ListaDisciplinas.Clear()
        Me._ListaNotas.Clear()
        Me._SoModulosAnosAnteriores = SoModulosAnosAnteriores
        Me._EscondeNomeAluno = EscondeNomeAluno
        Me._TodosOsModulos = TodosOsModulos

        If EmWord = True Then
            _tipo = DownloadContentType.Word
            _extensao = ".docx"
        ElseIf EmExcel = True Then
            _tipo = DownloadContentType.Excel
            _extensao = ".xlsx"
        Else
            _tipo = DownloadContentType.PDF
            _extensao = ".pdf"
        End If


        Me.Cursor = Cursors.Default
        ' GeraMapa runs as the task and MostraResultados follows it, so every field set above must
        ' already hold its value here.
        Me.StartAsyncTask(AddressOf GeraMapa, AddressOf MostraResultados, 300)

    End Sub


    ''' <summary>
    ''' Builds _ListaDisciplinas from up to three year classes, where 0 means that year is absent.
    ''' It also appends each nonzero ID to _ListaTFinal without clearing it first. Subject 323 is
    ''' kept only when _IncluirFCT is set.
    ''' </summary>
    Private Sub GetListaDisciplinas(ByVal IDTurma1Ano As Integer, ByVal IDTurma2Ano As Integer, ByVal IDTurma3Ano As Integer)

        Dim Disciplinas As New List(Of Tuple(Of String, Integer))

        ' First-year subjects are added without a duplicate check. Later years add a subject only
        ' if no earlier key is equal to it.
        If IDTurma1Ano <> 0 Then

            ' Year order matters: a key seen in year 1 keeps year 1's Ordem, and later duplicates
            ' are dropped.
            _ListaTFinal.Add(IDTurma1Ano)
            For Each Disciplina As DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma1Ano, 1, False)
                If Me._IncluirFCT Then
                    Disciplinas.Add(Tuple.Create(Of String, Integer)(Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao, Disciplina.Ordem))


                ElseIf Disciplina.Pk_Disciplina <> 323 Then
                    Disciplinas.Add(Tuple.Create(Of String, Integer)(Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao, Disciplina.Ordem))
                End If
            Next
        End If


        If IDTurma2Ano <> 0 Then

            _ListaTFinal.Add(IDTurma2Ano)

            For Each Disciplina As DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma2Ano, 1, False)

                Dim SiglaDisciplinaTreatada As String = Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao


                If Me._IncluirFCT = True Then
                    ' The duplicate test compares whole keys. Only an exact match counts as
                    ' present.
                    If Disciplinas.Where(Function(x) x.Item1 = SiglaDisciplinaTreatada).Count = 0 Then
                        Disciplinas.Add(Tuple.Create(Of String, Integer)(SiglaDisciplinaTreatada, Disciplina.Ordem))
                    End If
                ElseIf Disciplina.Pk_Disciplina <> 323 Then
                    If Disciplinas.Where(Function(x) x.Item1 = SiglaDisciplinaTreatada).Count = 0 Then
                        Disciplinas.Add(Tuple.Create(Of String, Integer)(SiglaDisciplinaTreatada, Disciplina.Ordem))
                    End If
                End If
            Next
        End If

        If IDTurma3Ano <> 0 Then

            _ListaTFinal.Add(IDTurma3Ano)
            For Each Disciplina As DTODisciplinasTurma In ServicoTurma.DaListaDisciplinasTurma(IDTurma3Ano, 1, False)
                Dim SiglaDisciplinaTreatada As String = Disciplina.Pk_Disciplina & "#" & ReportingHelper.TreatSiglaDisciplinaParaPautasProfissional(Disciplina.NomeAbreviado) & "#" & Disciplina.ID_ComponenteFormacao

                If Me._IncluirFCT = True Then
                    If Disciplinas.Where(Function(x) x.Item1 = SiglaDisciplinaTreatada).Count = 0 Then
                        Disciplinas.Add(Tuple.Create(Of String, Integer)(SiglaDisciplinaTreatada, Disciplina.Ordem))
                    End If
                ElseIf Disciplina.Pk_Disciplina <> 323 Then
                    If Disciplinas.Where(Function(x) x.Item1 = SiglaDisciplinaTreatada).Count = 0 Then
                        Disciplinas.Add(Tuple.Create(Of String, Integer)(SiglaDisciplinaTreatada, Disciplina.Ordem))
                    End If
                End If
            Next
        End If
        ' LINQ Order By is stable, so subjects with equal Ordem keep their insertion order, year 1
        ' first.
        For Each Item3 In (From x In Disciplinas Order By x.Item2)
            _ListaDisciplinas.Add(Item3.Item1)
        Next
    End Sub


    ''' <summary>
    ''' Runs as the async task. Each selected class adds one or more pages through AddPage. Errors
    ''' are stored in _ErroBarraProgresso for MostraResultados, and Finally always releases the
    ''' menu.
    ''' </summary>
    Private Sub GeraMapa()
        ' The message is reset on every run so an earlier failure cannot block publishing.
        _ErroBarraProgresso = ""
        Dim TemDados As Boolean = False
        Try


            For Each _Turma In Me._Turmas

                'Limpar os dados anteriores

                Me._ListaTFinal.Clear()
                Me._ListaDisciplinas.Clear()
                Me._ListaNotas.Clear()


                ' The three items are read by position as the year 1, 2 and 3 class IDs, with 0
                ' meaning none.
                Dim ListaPreparadaTurmas As List(Of Integer) = ServicoTurma.DaLista3TurmasCurso(_Turma, _IDDaEscola)
                Dim IDTurma1Ano As Integer = ListaPreparadaTurmas.Item(0)
                Dim IDTurma2Ano As Integer = ListaPreparadaTurmas.Item(1)
                Dim IDTurma3Ano As Integer = ListaPreparadaTurmas.Item(2)

                ' This check runs before the earlier-years filter below. It skips only this
                ' class; the message is left only when no class has a year.
                If IDTurma1Ano = 0 And IDTurma2Ano = 0 And IDTurma3Ano = 0 Then
                    Me.Cursor = Cursors.Default
                    Continue For

                End If
                ' TemDados records only that some class has a year class. A class whose table
                ' later turns out empty still counts.
                TemDados = True


                ' Year-class IDs greater than or equal to the selected class ID are dropped. For
                ' example, with selected class 500 and years 480, 500 and 0, the result is 480, 0
                ' and 0.
                If _SoModulosAnosAnteriores = True Then
                    If IDTurma1Ano >= _Turma Then
                        IDTurma1Ano = 0
                    End If

                    If IDTurma2Ano >= _Turma Then
                        IDTurma2Ano = 0
                    End If

                    If IDTurma3Ano >= _Turma Then
                        IDTurma3Ano = 0
                    End If
                End If

                GetListaDisciplinas(IDTurma1Ano, IDTurma2Ano, IDTurma3Ano)

                ' These texts are looked up by the selected class, not by the year classes.
                Dim AnoInicioFim As String = ServicoTurma.DaAnoInicioFimCurso(_Turma)
                Dim NomeCurso As String = ServicoCurso.DaNomeCursoPelaTurma(_Turma)
                Dim NomeTurma As String = ServicoTurma.DaNomeDaTurma(_Turma, Me._AnoCurricular123)


                'obtem os dados para preencher o relatório

                Dim AlunosTurma As List(Of DTOListaAlunosDirectorTurma) = ServicoTurma.DaListaAlunosTurma(_Turma)

                'JÁ NÃO HÁ DISTINÇÃO ENTRE ANO CORRENTE OU TRANSITADO, FOI PEDIDO QUE TODOS OS ANOS FIQUEM UNIDOS NO RELATÓRIO
                If _TodosOsModulos = True Then
                    ' Without _TodosOsModulos the class's student list is passed, which can narrow
                    ' the grades returned.
                    _ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, _LFaltas.Count > 0, _ConfigOrdemNAturalModulos, _IncluirNotasEquivalencia, _IncluirFCT)
                Else
                    _ListaNotas = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, _LFaltas.Count > 0, _ConfigOrdemNAturalModulos, _IncluirNotasEquivalencia, _IncluirFCT, AlunosTurma)
                End If


                ' Entries marked "#Flts#" are removed before the table is built, so column
                ' positions match the reduced list.
                If _SemRegistoFaltas Then
                    _ListaNotas.RemoveAll(Function(x) x.Contains("#Flts#"))
                End If

                ' DT starts with two fixed columns, followed by one column per subject/module
                ' named Campo3 onward. An empty table skips only this class, and pages added for
                ' other classes are still published.
                Dim DT As DataTable = ServicoImpressoes.ImprimirPautaAvaliacaoPeriodica_014f(_ListaDisciplinas, _ListaNotas, _ListaTFinal, _DataInicio, _DataFim, _ConfigOrdemNAturalModulos, _IDDaEscola, _OrdemPautaAlfabetica, _NumPautaTurmaProcesso, _LFaltas, _IncluirNotasEquivalencia, _MostraAverbamento, _Turma, AlunosTurma, Me._EscondeNomeAluno)
                If DT.Rows.Count = 0 Then
                    Continue For
                End If

                ' Campo1 is moved aside into DTAverbamento, keyed by NumProcesso, so it is not
                ' counted as a subject column. TrataAverbamento adds it back as the last column of
                ' each page.
                Dim DTAverbamento As New DataTable
                DTAverbamento.Columns.Add("NumProcesso", GetType(Integer))
                DTAverbamento.Columns.Add("Campo1", GetType(String))
                DTAverbamento.AcceptChanges()
                If _MostraAverbamento Then
                    For Each _Row As DataRow In DT.Rows
                        DTAverbamento.Rows.Add(_Row.Item("NumProcesso"), _Row.Item("Campo1"))
                    Next
                    DTAverbamento.AcceptChanges()
                    DT.Columns.Remove("Campo1")
                    DT.AcceptChanges()

                End If

                ' A page holds 46 subject columns (Campo3..Campo48). The note loop takes 0..45,
                ' which is 46 entries. With averbamento every constant drops by 2: 44 columns,
                ' padding to Campo46, and 44 notes.
                Dim NumColunasFixasPorPagina As Int16 = 46
                Dim NumColunasDesvio As Int16 = 48
                Dim NumColunasDesvio2 As Int16 = 49
                Dim NumLoops As Int16 = 45

                If _MostraAverbamento Then
                    NumColunasFixasPorPagina = NumColunasFixasPorPagina - 2
                    NumColunasDesvio = NumColunasDesvio - 2
                    NumColunasDesvio2 = NumColunasDesvio2 - 2
                    NumLoops = NumLoops - 2
                End If


                ' Subject columns are everything after the two fixed columns. For example, 32
                ' columns give 30 subjects; 30 ≤ 46, so Campo33..Campo48 are added (16 columns of
                ' "--") and 16 placeholder notes follow.
                Dim NumeroColunasDisciplinasQueExistem As Int32 = DT.Columns.Count - 2
                Dim i As Int32 = 0
                If NumeroColunasDisciplinasQueExistem <= NumColunasFixasPorPagina Then

                    'Como não existem colunas a mais preencher com --, este ciclo é para "forçar" que o número de colunas seja o máximo: "NumColunasDesvio"

                    For i = NumeroColunasDisciplinasQueExistem + 3 To NumColunasDesvio

                        DT.Columns.Add("Campo" & i, GetType(String))
                        DT.AcceptChanges()

                        For Each _Row As DataRow In DT.Rows
                            _Row.Item("Campo" & i) = "--"
                            _Row.AcceptChanges()
                        Next

                        ' One placeholder per padded column keeps ListaNotas aligned with the
                        ' column index.
                        _ListaNotas.Add("0##0##")

                    Next
                    If _MostraAverbamento Then
                        TrataAverbamento(DT, DTAverbamento)

                    End If


                    ImprimePautaAvaliacaoPeriodica(DT, _ListaNotas, _Turma, NomeTurma, _DataInicio.ToShortDateString, _DataFim.ToShortDateString, AnoInicioFim, NomeCurso)

                Else

                    'MODELO HÍBRIDO:


                    Dim VezesQueAtinge12ColunasPreenchidas As Int32 = CInteger(Math.Ceiling(NumeroColunasDisciplinasQueExistem / NumColunasFixasPorPagina))


                    Dim dic As New Dictionary(Of Int32, Int32)

                    ' Each page's first source column: 3, 49, 95… in steps of 46 without
                    ' averbamento, and 3, 47, 91… in steps of 44 with it.
                    dic.Add(1, 3)
                    dic.Add(2, If(_MostraAverbamento, 47, 49))
                    dic.Add(3, If(_MostraAverbamento, 91, 95))
                    dic.Add(4, If(_MostraAverbamento, 135, 141))
                    dic.Add(5, If(_MostraAverbamento, 179, 187))
                    dic.Add(6, If(_MostraAverbamento, 223, 233))


                    For Each _vezes As Int32 In dic.Keys


                        If _vezes <= VezesQueAtinge12ColunasPreenchidas Then


                            Dim DTCalculaDeltaColunas = DT.Copy
                            Dim NovaListaNotas As New List(Of String)
                            For NumColuna = 3 To NumeroColunasDisciplinasQueExistem + 2
                                ' A page keeps source columns from its start to start+46. With 100
                                ' subjects, page 1 keeps Campo3..Campo49, page 2 keeps
                                ' Campo49..Campo95, and page 3 keeps Campo95..Campo102.
                                If NumColuna < dic(_vezes) Or NumColuna > (dic(_vezes) + NumColunasFixasPorPagina) Then
                                    DTCalculaDeltaColunas.Columns.Remove("Campo" & NumColuna)
                                End If
                            Next
                            DTCalculaDeltaColunas.AcceptChanges()

                            ' Every page's subject columns are renamed Campo3 onward so the report
                            ' always sees the same column names. For example, page 3's
                            ' Campo95..Campo102 become Campo3..Campo10.
                            If VezesQueAtinge12ColunasPreenchidas <> 1 Then

                                For K = 2 To DTCalculaDeltaColunas.Columns.Count - 1
                                    Dim calculaDeltaRenomeiaNovoK = K + 1
                                    DTCalculaDeltaColunas.Columns(K).ColumnName = "Campo" & calculaDeltaRenomeiaNovoK

                                Next
                                DTCalculaDeltaColunas.AcceptChanges()

                            End If


                            ' Fills a short last page up to NumColunasDesvio with "--". In the
                            ' page-3 example, Campo11..Campo48 are added.
                            For i = DTCalculaDeltaColunas.Columns.Count + 1 To NumColunasDesvio

                                DTCalculaDeltaColunas.Columns.Add("Campo" & i, GetType(String))
                                DTCalculaDeltaColunas.AcceptChanges()

                                For Each _Row As DataRow In DTCalculaDeltaColunas.Rows
                                    _Row.Item("Campo" & i) = "--"
                                    _Row.AcceptChanges()

                                Next

                            Next

                            'este ciclo é para apagar as colunas de disciplinas JÁ impressas nas pag anteriores


                            For KK = 0 To NumLoops
                                Try
                                    NovaListaNotas.Add(_ListaNotas.Item(0))
                                    _ListaNotas.RemoveAt(0)
                                Catch _ex As Exception

                                    'FALTAM DADOS de notas PARA ESTAS DISCIPLINAS: ASSIM ADICIONAM-SE DADOS FICTICIOS PARA EVITAR ERROS PQ NÃO VEM REGISTOS DE NOTAS PARA TODAS AS DISCIPLINAS DO ALUNO
                                    NovaListaNotas.Add("0##0##")

                                End Try
                            Next

                            ' Averbamento is re-added after padding and renaming so Campo1 is
                            ' never renumbered or counted as a subject.
                            If _MostraAverbamento Then
                                TrataAverbamento(DTCalculaDeltaColunas, DTAverbamento)

                            End If
                            ImprimePautaAvaliacaoPeriodica(DTCalculaDeltaColunas, NovaListaNotas, _Turma, NomeTurma, _DataInicio.ToShortDateString, _DataFim.ToShortDateString, AnoInicioFim, NomeCurso)


                        Else

                            Exit For

                        End If

                    Next


                End If

            Next
            ' Set only when no selected class had any year class.
            If Not TemDados Then
                _ErroBarraProgresso = "Não existem dados para este intervalo de datas."
            End If

        Catch _exc As Exception
            _ErroBarraProgresso = _exc.ToString


        Finally
            'libertar menu
            SetAsyncTaskAsFinished()
        End Try


    End Sub

    ''' <summary>
    ''' Runs after GeraMapa. On success it publishes every page added through AddPage under
    ''' NomeReduzidoRelatorio with the chosen format and extension.
    ''' </summary>
    Private Sub MostraResultados()
        If Trim(_ErroBarraProgresso) <> "" Then
            MyMsg.Print(_ErroBarraProgresso)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        _pdf = PublishWithFileName(_send, _tipo, _extensao, Me.NomeReduzidoRelatorio)

        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Builds one report page from a table whose subject columns are Campo3 onward and whose notes
    ''' list is aligned with them, then adds it to the pending output.
    ''' </summary>
    Private Sub ImprimePautaAvaliacaoPeriodica(ByVal DT As DataTable, ByVal ListaNotas As List(Of String), ByVal IDTurma As Int32, ByVal NomeTurma As String, ByVal DataInicio As String, ByVal DataFim As String, ByVal AnoInicioFim As String, ByVal NomeCurso As String)

        Dim Servico As InovarServices.GLOBAL_.UtilService = New InovarServices.GLOBAL_.UtilService

        Dim ComPeriodo As String = ""
        ' For semester schools the label comes from the class's own active evaluation moment, and
        ' otherwise from the session's period text. The class's school year decides which applies.
        If Me._ImprimirPeriodoAtivo Then
            Dim isSistemaSemestre As Boolean
            isSistemaSemestre = Vars.SingularCases.EscolaUsaSemestres(New Turma(IDTurma).AnoLectivo())
            If isSistemaSemestre Then
                Dim helper As New MomentosDeAvaliacaoHelper(IDTurma, AppItem.ProfissionalAppItem)
                ComPeriodo = "(" & helper.GetMomentoAtivo.Designacao & ")"
            Else
                ComPeriodo = "(" & Me._PeriodoAtivoTexto & ")"
            End If
        End If

        Dim fPF As FooterDataPautaFrequencia = GetFooterDataPautaFrequencia(IDTurma)

        Dim Constr As Relatorios.Profissional.P14.Construtor = New Relatorios.Profissional.P14.Construtor

        Constr.NomeEscola = _EscolaNomeEscolaImpressao
        Constr.NomeCurso = NomeCurso
        Constr.AnoInicioFim = AnoInicioFim
        Constr.NomeTurma = NomeTurma
        Constr.AnoLetivo = _AnoLectivoTexto
        ' The dates arrive already formatted as short date strings, so their layout follows the
        ' current culture.
        Constr.Periodo = "De " & DataInicio & " até " & DataFim
        Constr.Periodo2 = ComPeriodo
        Constr.LocalidadeEscola = _EscolaConcelhoFreguesiaImprimir
        Constr.CargoDireccao = fPF.OrgaoGestao
        Constr.NomeDireccao = fPF.NomeOrgaoGestao
        Constr.TituloDT = fPF.TituloDocente
        Constr.NomeDT = fPF.DT
        Constr.TituloSecretario = fPF.TituloSecretario
        Constr.NomeSecretario = fPF.Secretario
        ' Adds a suffix to the title only when absence entries were removed in GeraMapa.
        Constr.TituloRelatorio = If(_SemRegistoFaltas, " (sem registo de faltas)", "")
        Constr.NomeMod = "Mod. P014f"
        Constr.EscondeSecretario = fPF.EscondeSecretario
        Constr.EscondeDT = fPF.EscondeDT
        Constr.EscondeDiretor = fPF.EscondeDiretor


        Constr.Legenda = ReportingHelper.GetLegenda_P014

        'Adicionar listas dinâmicas:

        Dim DictUnicoComponentesListaNotas As New Dictionary(Of String, Object)


        ' Key suffix j+3 ties note j to column Campo(j+3). For a placeholder "0##0##", Split gives
        ' "0", "", "0", "", "", so subject, module and grade are all empty. ComFaltaNota is True
        ' if the entry holds any of the three absence markers.
        For j As Int32 = 0 To ListaNotas.Count - 1
            Dim _arr = Split(ListaNotas(j), "#")
            DictUnicoComponentesListaNotas.Add("Disciplina" & j + 3, _arr(1))
            DictUnicoComponentesListaNotas.Add("Modulo" & j + 3, _arr(3))
            DictUnicoComponentesListaNotas.Add("Nota" & j + 3, _arr(4))
            DictUnicoComponentesListaNotas.Add("ComFaltaNota" & j + 3, ListaNotas(j).Contains("#Flts#") OrElse ListaNotas(j).Contains("#FJ#") OrElse ListaNotas(j).Contains("#FI#"))
        Next


        Dim _Cabecalho As New Relatorios.Profissional.P14.Cabecalho
        ' The keys DisciplinaN, ModuloN, NotaN and ComFaltaNotaN are handed with the header object
        ' to SetValuesOfDictionaryTo.
        Servico.SetValuesOfDictionaryTo(DictUnicoComponentesListaNotas, _Cabecalho)
        'fim

        Dim isExcel As Boolean = _tipo = DownloadContentType.Excel

        ' The layout with or without averbamento must match whether Campo1 was re-added to DT.
        Dim P14p = New Relatorios.Profissional.P14(Constr, If(_MostraAverbamento, Relatorios.Profissional.P14.TipoRelatorio.PautaAvaliacaoComAverbamento, Relatorios.Profissional.P14.TipoRelatorio.PautaAvaliacaoSemAverbamento), isExcel)
        P14p.SetToReport(DT, _Cabecalho)

        ' Pages accumulate here until MostraResultados publishes them in one file.
        AddPage(P14p, _tipo, False)

    End Sub

    ''' <summary>
    ''' Returns an empty footer for class 0, with all strings Nothing and all flags False. Otherwise
    ''' it merges the class's print configuration with the class director and secretary names.
    ''' </summary>
    Private Function GetFooterDataPautaFrequencia(pkTurma As Integer) As FooterDataPautaFrequencia

        Dim fDPF As New FooterDataPautaFrequencia

        If pkTurma = 0 Then
            Return fDPF
        End If

        Dim servicoTurmaBasico As New InovarServices.EnsinoBasico.TurmaService
        Dim servicoUtil As New InovarServices.GLOBAL_.UtilService

        Dim servicoDadosExtra As IDadosExtraTurmaService = New DadosExtraTurmaProfissionalService
        Dim configTurmaImpressao As InovarDal.DataStructRegular.ConfigTurmaImpressao = servicoDadosExtra.Get(Of InovarDal.DataStructRegular.ConfigTurmaImpressao)(pkTurma)
        Dim profTurmaProf As InovarServices.DALDTOs.DTODiretorTurmaSecretario = InovarServices.GLOBAL_.TurmaService.GetProfessorDTSecretarioByIdTurma(True, pkTurma)

        ' With no DTO, DT and Secretario stay Nothing. A blank name becomes "".
        If profTurmaProf IsNot Nothing Then
            fDPF.DT = If(Not String.IsNullOrWhiteSpace(profTurmaProf.diretorTurmaNome), servicoUtil.ReduzNomeEColocaPriLetraMaiuscula(profTurmaProf.diretorTurmaNome), "")
            fDPF.Secretario = If(Not String.IsNullOrWhiteSpace(profTurmaProf.secretarioNome), servicoUtil.ReduzNomeEColocaPriLetraMaiuscula(profTurmaProf.secretarioNome), "")
        End If

        ' A configured secretary title gets "O(A) " prepended, but a configured DT title is used
        ' as is. The default DT title is _TituloDT without its colon, for example "O(A) Diretor(a)
        ' de Turma".
        fDPF.TituloSecretario = If(Not String.IsNullOrWhiteSpace(configTurmaImpressao.Secretario), "O(A) " & configTurmaImpressao.Secretario, "O(A) Secretário(a)")
        fDPF.TituloDocente = If(Not String.IsNullOrWhiteSpace(configTurmaImpressao.DT), configTurmaImpressao.DT, _TituloDT.TrimEnd(":"c))
        fDPF.OrgaoGestao = If(Not String.IsNullOrWhiteSpace(configTurmaImpressao.Diretor), configTurmaImpressao.Diretor, "O(A) " & Me._MyApp.Escola.TipoOrgaoGestao)
        fDPF.NomeOrgaoGestao = servicoUtil.ReduzNomeEColocaPriLetraMaiuscula(Me._MyApp.Escola.NomeOrgaoGestao)

        ' Each Esconde flag is the inverse of the matching active setting in the class
        ' configuration.
        fDPF.EscondeData = Not configTurmaImpressao.DataAtiva
        fDPF.EscondeDiretor = Not configTurmaImpressao.DiretorAtivo
        fDPF.EscondeDT = Not configTurmaImpressao.DTAtivo
        fDPF.EscondeSecretario = Not configTurmaImpressao.SecretarioAtivo

        Return fDPF

    End Function

    ''' <summary>
    ''' Appends Campo1 to the page table and, for each row, copies the value from the first
    ''' averbamento row with the same NumProcesso. The averbamento table keeps rows from the full
    ''' DT, so any page's rows can be looked up.
    ''' </summary>
    Private Sub TrataAverbamento(ByVal DT As DataTable, ByVal DTAverbamento As DataTable)
        DT.Columns.Add("Campo1", GetType(String))
        For Each _Row As DataRow In DT.Rows
            Dim Row As DataRow() = DTAverbamento.Select("NumProcesso = " & CInteger(_Row.Item("NumProcesso")) & "")

            If Row IsNot Nothing Then
                _Row.Item("Campo1") = Row(0).Item("Campo1")
                _Row.AcceptChanges()

            End If

        Next

    End Sub

    ''' <summary>
    ''' The long report name is the tooltip text set in the constructor.
    ''' </summary>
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
    ''' Builds a new dictionary on every read. All ReportDataNeeded values start False, and only
    ''' Turma and Turmas are then set True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim Dic As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each _Value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                Dic(_Value) = False
            Next

            Dic.Item(ReportDataNeeded.Turma) = True
            Dic.Item(ReportDataNeeded.Turmas) = True

            Return Dic
        End Get
    End Property

    ''' <summary>
    ''' Indicar os niveis de Ensino que devem permitir o print dinamico deste botão
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only professional courses are listed, so the button is offered for that level alone.
            Dim d() As NivelEnsino = {NivelEnsino.ProfissionalCursosProfissionais}
            Return d

        End Get
    End Property

    ''' <summary>
    ''' Returns the last published bytes, or Nothing before a successful publish or after an error
    ''' run.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    ''' <summary>
    ''' The parameterless overload always prints with send True.
    ''' </summary>
    Public Sub Print()
        Me.Print(True)

    End Sub



End Class
