' Builds a class plan document ("Plano de turma") for one class or several, as a Telerik report
' book whose sections follow the plan configured for the class. Print() checks the session
' selection, loads the plan into _plano and opens the PrePrint dialog. The dialog calls back
' Print(conf), which fills a MyData with run-wide settings and runs PrintMassiveData on an
' ASyncTask. For each class id, GeneratePorTurma gathers header data and assessment periods into a
' DadosImpressaoEB205, and Generate renders the cover, every active section, an index, the export
' and an optional appended EB135a PDF. Each result goes to AddPage, and SendReport publishes the
' accumulated output when the task completes. The plan is read once, for the class in FK_Turma,
' and that same section list drives every class generated in the run.
Imports Caracterizacao
Imports GUICaracterizacao
Imports Gizmox.WebGUI.Common.Interfaces
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Forms.Office
Imports InovarMais.Core.Shared
Imports InovarMais.Reporting
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.ImpressoesComportamentosAluno
Imports InovarServices.EnsinoBasico.Impressao.EB199
Imports InovarServices.EnsinoBasico.TurmaServiceNovoLayout
Imports InovarServices.GLOBAL_
Imports InovarProfissionalDAL
Imports MembershipRolesProfiles
Imports MembershipRolesProfiles.RGPD
Imports Relatorios.Alunos
Imports Relatorios.Alunos.EB011
Imports Relatorios.Alunos.EB019
Imports Relatorios.Alunos.EB030
Imports Relatorios.Alunos.EB062
Imports Relatorios.Alunos.EB067
Imports Relatorios.Alunos.EB093
Imports Relatorios.Alunos.EB111
Imports Relatorios.Alunos.EB113
Imports Relatorios.Alunos.EB125
Imports Relatorios.Alunos.EB199_AtaReuniaoComEE
Imports Relatorios.Alunos.EB203_FaltasPorMotivo
Imports Relatorios.Alunos.SubIndice
Imports Relatorios.Alunos.Subreport_DL542018
Imports Relatorios.Alunos.Subreport_EB019
Imports Relatorios.Alunos.Subreport_EB030
Imports Relatorios.Alunos.Subreport_EB062
Imports Relatorios.Alunos.Subreport_EB067
Imports Relatorios.Alunos.Subreport_EB113
Imports Relatorios.Alunos.Subreport_EB125
Imports Relatorios.Alunos.Subreport_EB199
Imports Relatorios.Alunos.Subreport_EB203
Imports Relatorios.Alunos.Subreport_TabelaComColunasPredefinidasUtilizador
Imports Relatorios.Alunos.Subreport_TabelaUtilizador
Imports Relatorios.Alunos.Subreport_TextoUtilizador
Imports Relatorios.Common
Imports RestSharp
Imports Telerik.Reporting
Imports Relatorios.Profissional

Public Class EB205
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName in SendReport. It defaults to True and is overwritten only by
    ''' Print(send).
    ''' </summary>
    Private _send As Boolean = True

    ''' <summary>
    ''' Bytes returned by the last SendReport, exposed through the PDF property. It stays Nothing
    ''' until a run has published.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' Set at the start of every Print() run, together with _ip and _vista, from the RGPD helper
    ''' and the caller address.
    ''' </summary>
    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String

    ''' <summary>
    ''' Reset to a new empty list on every Print() run.
    ''' </summary>
    Private _idsAlunos As List(Of Integer)

    ''' <summary>
    ''' Export format chosen in the pre-print dialog. Generate uses it for ReportBook.Export, and it
    ''' also gates the FaltasMotivos, ComportamentoAluno and EB135a parts, which are produced only
    ''' for PDF.
    ''' </summary>
    Private _tipo As DownloadContentType
    ''' <summary>
    ''' Used by GenerateEB199. GeneratePorTurma declares a local of the same name that hides this
    ''' field inside that method.
    ''' </summary>
    Private sTurmaNL As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
    Private su As New InovarServices.GLOBAL_.UtilService
    ''' <summary>
    ''' Set only by the Boolean constructor. The parameterless constructor leaves it False, so
    ''' basic-education services and session year fields are used.
    ''' </summary>
    Private _profissional As Boolean
    ''' <summary>
    ''' Section configuration loaded in Print(). Generate walks it by Ordem, and both Print() and
    ''' Generate look in it for an active EstatisticoEB135a section.
    ''' </summary>
    Private _plano As List(Of InovarDal.IdentOrmModel.ConfiguradorPlanoTurma)
    ''' <summary>
    ''' True only outside the professional app, when the class spans 1st cycle, 2nd cycle, 3rd cycle
    ''' or secondary. It is copied into MyData.PermiteEB135a.
    ''' </summary>
    Private _temEB135a As Boolean = False
    ''' <summary>
    ''' Taken from a school-specific switch in Print() and passed to the timetable data fetch in
    ''' GenerateEB067.
    ''' </summary>
    Private _IncluirNomeReduzidoDocenteHorario As Boolean = False
    ''' <summary>
    ''' Answers to the plan's custom sections for the class being generated. Generate reloads it per
    ''' class, so GenerateOutro always matches answers of the current class.
    ''' </summary>
    Private respostasDaturma As List(Of InovarDal.IdentOrmModel.ComentariosPlanoTurma)

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New(profissional As Boolean)
        MyBase.New()
        _profissional = profissional
        Me.ButtonText = "EB205"
        Me.ButtonToolTip = "Plano de turma"
        ' Wires the button click to the parameterless Print, which starts the dialog flow.
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub New()
        MyBase.New()
        Me.ButtonText = "EB205"
        Me.ButtonToolTip = "Plano de turma"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded flag starts False, and only Turma and Turmas are turned on, so the
    ''' host supplies either a single class or a multi-class selection.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each v As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(v) = False
            Next
            d(ReportDataNeeded.Turma) = True
            d(ReportDataNeeded.Turmas) = True
            Return d
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array: no specific education level is declared for this report.
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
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
    ''' Entry used by callers that decide whether the result is sent. The flag is stored for
    ''' SendReport before the normal flow starts.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Validates the selection, loads the plan and assembles the dialog options. The actual
    ''' generation happens in Print(conf), which the dialog calls back.
    ''' </summary>
    Public Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession()

        ' At least one of FK_Turma or the Turmas selection must be set. With both empty, the user
        ' is warned and nothing else runs.
        If s.Report.FK_Turma = 0 AndAlso s.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)

        _vista = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        _idsAlunos = New List(Of Integer)

        _IncluirNomeReduzidoDocenteHorario = Vars.SingularCases.GetManager.EscolaProfissionalIxtalor()

        ' GetPlano returns Nothing when the class has no plan configuration or its IdPlano is 0.
        ' In that case the user is warned and the dialog is never opened.
        _plano = GetPlano(s.Report.FK_Turma, _profissional)
        If _plano Is Nothing Then
            MyMsg.W("A turma selecionada não tem um plano configurado.")
            Exit Sub
        End If

        ' The base dialog options are output format and plan date, each with an empty argument
        ' array.
        Dim ll As New List(Of Tuple(Of PrePrint.Opcao, Object()))(
            {Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, {}),
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DataPlanoTurma, {})}
        )

        'EB135a
        If Not _profissional Then
            ' The returned dictionary is indexed directly by NivelEnsino. The keys read here must
            ' therefore be present, or the indexer throws KeyNotFoundException.
            Dim dict = New TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(s.Report.FK_Turma)

            ' Example: a pre-school-only class gives False for all four levels, so the EB135a
            ' period option is not offered.
            _temEB135a = dict(NivelEnsino.Primeiro_Ciclo) OrElse dict(NivelEnsino.Segundo_Ciclo) OrElse
                dict(NivelEnsino.Terceiro_Ciclo) OrElse dict(NivelEnsino.Secundário)
        End If
        'EB135a
        If _temEB135a Then
            ' The period choice is added only when the plan has an active EB135a section. The
            ' second text warns that PDF is required, matching the PDF check in Generate.
            If _plano.Any(Function(x) x.Ativo AndAlso x.Seccao = ConfiguradorPlanoTurma.Seccoes.EstatisticoEB135a) Then
                Dim s1 As String =
                "Para incluir este documento (EB135a), o plano terá de ser gerado no formato PDF."

                ll.Add(Tuple.Create(Of PrePrint.Opcao, Object())(
                        PrePrint.Opcao.Periodos,
                        {"Períodos a considerar para o documento EB135a",
                          s1
                        }))
            End If
        End If

        ' AddressOf Print resolves to the Print(conf As PrePrintDTO) overload, which becomes the
        ' dialog callback.
        PrePrint.Open(AddressOf Print, ll.ToArray())
    End Sub

    ''' <summary>
    ''' Runs after the dialog. It turns the chosen options plus session and application
    ''' configuration into one MyData, then generates every class on a background task.
    ''' </summary>
    Private Sub Print(conf As PrePrintDTO)
        Dim s = SessionHelper.GetFromSession()
        Dim a = ApplicationHelper.GetFromApplication()

        Dim sProfessor As New ProfessorServiceNovoLayout

        ' Stored in a field before generation, because Generate and SendReport read the format
        ' from _tipo rather than from conf.
        _tipo = conf.Formato
        ' This book goes into MyData, but Generate replaces DadosImpressaoEB205.Book with a fresh
        ' ReportBook for each class.
        Dim book = New Telerik.Reporting.ReportBook
        ' Converts the periods and moments picked for EB135a into the period list later passed to
        ' EB135aWH or EB135priWH.
        Dim periodos = CRViewModelDataWareHousingBase.GetPeriodoEnums(conf.Periodos, conf.Momentos)

        ' The professional flag chooses between the professional and regular academic-year fields.
        ' Professional-only settings fall back to neutral values otherwise, such as False, an
        ' empty dictionary or 0 minutes.
        Dim myData = New MyData With {
           .Ase = True,
           .ComSabado = conf.ComSabado,
           .DiaCalculoIdade = 15,
           .TodasDisciplinasDaTurma = conf.TodasDisciplinasDaTurma,
           .Book = book,
           .DataHorario = conf.DataPlanoTurma,
           .AnoLetivo = If(_profissional, s.AnoLectivoProfissional.AnoLectivoInteiro, s.AnoLectivo.Inteiro),
           .AnoLetivoTexto = If(_profissional, s.AnoLectivoProfissional.AnoLectivoTexto, s.AnoLectivo.Texto),
           .NomeEscola = ApplicationHelper.GetFromApplication.Escola.NomeImpressao,
           .OrdenarPautaAlfabeticamente = a.Config.OrdenarPautaAlfabeticamente,
           .NumPautaTurmaProcesso = a.Config.NumPautaTurmaProcesso,
           .Profissional = _profissional,
           .CargoDirecao = a.Escola.TipoOrgaoGestao,
           .AnoCurricular123 = a.Config_profissional.AnoCurricular123,
           .DataInicio = If(_profissional, s.AnoLectivoProfissional.AnoLectivoInicio1Periodo, s.AnoLectivo.Inicio1PGlobal),
           .DataTermo = If(_profissional, s.AnoLectivoProfissional.AnoLectivoFim3Periodo, s.AnoLectivo.Fim3PGlobal),
           .Periodo = s.AnoLectivo.Periodo,
           .IDEscola = a.Escola.ID,
           .SumariosPorHoraInicioFim = If(_profissional, a.Config_profissional.SumariosPorHoraInicioFim, False),
           .ValorFormulaParaMinutosTempoLetivo = If(_profissional, a.Config_profissional.ValorFormulaParaMinutosTempoLetivo, New Dictionary(Of Integer, Double)),
           .ConfigTotalFaltasPorAnoLectivo = If(_profissional, a.Config_profissional.ConfigTotalFaltasPorAnoLectivo, False),
           .PkMatricula = s.Report.FK_Matricula,
           .MinutosTempoLetivo = If(_profissional, UtilsProfissional.GetValorFormulaParaMinutosTempoLectivo(), 0),
           .IDAnoLetivo = s.AnoLectivo.ID,
           .PeriodosEB135 = periodos,
           .PermiteEB135a = _temEB135a
        }

        ' A multi-class selection takes precedence. FK_Turma is used only when Turmas is empty.
        If s.Report.Turmas.Count > 0 Then 'mais do que uma turma
            myData.IdsTurmas = s.Report.Turmas.Keys.ToList()
        Else
            myData.IdsTurmas = New List(Of Integer) From {s.Report.FK_Turma}
        End If

        Dim rp = New DTOReport

        ' PrintMassiveData is the work delegate. The second delegate calls SendReport, which
        ' publishes what the per-class AddPage calls accumulated.
        Dim t As New ASyncTask(3000, "", Nothing)
        t.Run(Sub() PrintMassiveData(myData, rp),
              Sub()
                  SendReport()
              End Sub)
    End Sub

    ''' <summary>
    ''' Reads the class's ConfigTurmaPlano through the factory service for the chosen application,
    ''' then loads the plan sections for its IdPlano.
    ''' </summary>
    Private Function GetPlano(idTurma As Integer, isProfissional As Boolean) As List(Of ConfiguradorPlanoTurma)
        Dim cp = DadosExtraTurmaFactory.GetService(If(isProfissional, AppItem.Profissional, AppItem.EnsinoBasico)).Get(Of DataStructRegular.ConfigTurmaPlano)(idTurma)

        If cp Is Nothing OrElse cp.IdPlano = 0 Then Return Nothing

        Return DataAcessFactorys.ConfigPlanoTurmaFactory.Get(cp.IdPlano)
    End Function

    ''' <summary>
    ''' The MyData instance is shared across iterations. IdTurma is overwritten before each
    ''' GeneratePorTurma call, which reads it at its start.
    ''' </summary>
    Private Sub PrintMassiveData(param As Object, dto As DTOReport)
        Dim myData = DirectCast(param, MyData)

        ' Classes are generated one after another, and each produces its own export handed to
        ' AddPage.
        For Each idTurma In myData.IdsTurmas
            myData.IdTurma = idTurma
            Me.GeneratePorTurma(myData, dto)
        Next

    End Sub

    ''' <summary>
    ''' Collects what every section needs for one class: cover header (year, class director, school,
    ''' class name), course name and the assessment period list. It then calls Generate with that
    ''' snapshot.
    ''' </summary>
    Private Sub GeneratePorTurma(conf As MyData, dto As DTOReport)
        Dim sTurmaNL As New TurmaServiceNovoLayout
        Dim sCurriculo As New CurriculosService()
        Dim sTurma As New InovarServices.EnsinoBasico.TurmaService()
        Dim sEscola As New EscolaService()

        Dim dados As New Relatorios.Alunos.EB205_PlanoTurma.Construtor()

        Dim pkTurma = conf.IdTurma
        Dim isPreOrPri As Boolean = False
        Dim nomeDoCurso As String = ""
        ' Each tuple is (start, end, short label). GenerateEB199 uses the list to name the period
        ' that contains a meeting date.
        Dim lPeriodos As New List(Of Tuple(Of Date, Date, String))

        If conf.Profissional Then
            Dim sCurso As New InovarProfissionalDAL.DAL.CursoService()
            nomeDoCurso = sCurso.DaNomeCursoPelaTurma(pkTurma)
            Dim sTurmaPro As New InovarProfissionalDAL.DAL.TurmaService()
            ' First() requires the professional service to return at least one class director,
            ' otherwise it throws InvalidOperationException.
            dados = New Relatorios.Alunos.EB205_PlanoTurma.Construtor() With {
                .AnoLetivo = conf.AnoLetivoTexto,
                .DiretorTurma = sTurmaPro.DaDadosDirectorTurma(pkTurma).First().Nome,
                .NomeDaEscola = sTurmaPro.GetEscolaDaTurma(pkTurma),
                .NomeDaTurma = sTurmaPro.DaNomeDaTurma(pkTurma, False)
            }
            ' With semesters, intercalar periods are dropped. For example, two semesters plus one
            ' intercalar moment yield two tuples.
            If Vars.SingularCases.EscolaUsaSemestres(conf.AnoLetivo) Then
                Dim configAvaliacao As DataStructRegular.ConfigTurmaAvaliacaoSemestres =
                    DirectCast(New InovarServices.DadosExtraTurmaProfissionalService(), InovarServices.IDadosExtraTurmaService).Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(pkTurma)
                For Each p In configAvaliacao.Periodos
                    If Not p.Intercalar Then
                        lPeriodos.Add(Tuple.Create(p.Inicio, p.Fim, p.DesignacaoCurta))
                    End If
                Next
            Else
                ' Without semesters, three fixed terms are added, labelled "1.º P" to "3.º P".
                Dim configAvaliacao As DataStructRegular.ConfigTurmaAvaliacao =
                    DirectCast(New InovarServices.DadosExtraTurmaProfissionalService(), InovarServices.IDadosExtraTurmaService).Get(Of DataStructRegular.ConfigTurmaAvaliacao)(pkTurma)
                lPeriodos.Add(Tuple.Create(configAvaliacao.Inicio1P, configAvaliacao.Fim1P, "1.º P"))
                lPeriodos.Add(Tuple.Create(configAvaliacao.Inicio2P, configAvaliacao.Fim2P, "2.º P"))
                lPeriodos.Add(Tuple.Create(configAvaliacao.Inicio3P, configAvaliacao.Fim3P, "3.º P"))
            End If
        Else
            ' The course lookup returns an entry per class, and element 1 of this class's entry is
            ' used as the course name.
            nomeDoCurso = sCurriculo.DaIDNomeCursoPelasTurmas(New List(Of Integer)(New Integer() {pkTurma}))(pkTurma)(1)
            dados = New Relatorios.Alunos.EB205_PlanoTurma.Construtor() With {
                .AnoLetivo = conf.AnoLetivoTexto,
                .DiretorTurma = sTurma.DaDadosDirectorTurma(pkTurma).Nome,
                .NomeDaEscola = sEscola.DaNomeEscolaPelaTurma(pkTurma),
                .NomeDaTurma = sTurma.DaNomeTurmaComAno(pkTurma, "", "")
            }
            ' isPreOrPri is True for pre-school or 1st cycle classes. It later picks the EB135
            ' variant and the timetable flag.
            Dim dict = sTurmaNL.VerificaAnoTurmaPelaTurma(pkTurma)
            isPreOrPri = dict(NivelEnsino.Pre_Escolar) OrElse dict(NivelEnsino.Primeiro_Ciclo)

            ' Pre-school is tested first, so a class flagged as both gets the educator label.
            ' Other levels keep the Construtor's default MencaoDT.
            If dict(NivelEnsino.Pre_Escolar) Then
                dados.MencaoDT = "Educador(a) de turma:"
            ElseIf dict(NivelEnsino.Primeiro_Ciclo) Then
                dados.MencaoDT = "Professor(a) titular de turma:"
            End If

            If Vars.SingularCases.EscolaUsaSemestres(conf.AnoLetivo) Then
                Dim configAvaliacao As DataStructRegular.ConfigTurmaAvaliacaoSemestres =
                    DirectCast(New InovarServices.DadosExtraTurmaService(), InovarServices.IDadosExtraTurmaService).Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(pkTurma)
                For Each p In configAvaliacao.Periodos
                    If Not p.Intercalar Then
                        lPeriodos.Add(Tuple.Create(p.Inicio, p.Fim, p.DesignacaoCurta))
                    End If
                Next
            Else
                Dim configAvaliacao As DataStructRegular.ConfigTurmaAvaliacao =
                    DirectCast(New InovarServices.DadosExtraTurmaService(), InovarServices.IDadosExtraTurmaService).Get(Of DataStructRegular.ConfigTurmaAvaliacao)(pkTurma)
                lPeriodos.Add(Tuple.Create(configAvaliacao.Inicio1P, configAvaliacao.Fim1P, "1.º P"))
                lPeriodos.Add(Tuple.Create(configAvaliacao.Inicio2P, configAvaliacao.Fim2P, "2.º P"))
                lPeriodos.Add(Tuple.Create(configAvaliacao.Inicio3P, configAvaliacao.Fim3P, "3.º P"))
            End If
        End If

        ' The numbering and alphabetical ordering flags for the snapshot come from this
        ' configuration object, not from the values stored in MyData.
        Dim ao As New DALENSINOBASICO.Configuracao(1)

        ' Per-class snapshot handed to every section generator. Generate replaces its Book, so
        ' nothing from a previous class carries over.
        Dim meusDados As New DadosImpressaoEB205 With {
            .NumPautaProcesso = ao.NumeroNaPautaProcesso,
            .OrdenarAlfabeticamente = ao.OrdenarPautasAlfabeticamente,
            .Aplicacao = If(conf.Profissional = False, AppItem.EnsinoBasico, AppItem.Profissional),
            .AnoLetivo = conf.AnoLetivo,
            .AnoLetivoTexto = conf.AnoLetivoTexto,
            .Ase = conf.Ase,
            .ComSabado = conf.ComSabado,
            .DataHorario = conf.DataHorario,
            .Dia = conf.DiaCalculoIdade,
            .IsPreOrPri = isPreOrPri,
            .Pk_Ciclo = sCurriculo.DaIDNivelEnsinoPelaTurma(pkTurma),
            .PkTurma = pkTurma,
            .TodasAsDisciplinas = conf.TodasDisciplinasDaTurma,
            .NomeCurso = nomeDoCurso,
            .dadosEB205 = dados,
            .IsProfissional = conf.Profissional,
            .Book = conf.Book,
            .NomeEscola = conf.NomeEscola,
            .CargoDirecao = conf.CargoDirecao,
            .LPeriodos = lPeriodos,
            .AnoCurricular123 = conf.AnoCurricular123,
            .IDDT = sTurma.DaDadosDirectorTurma(conf.IdTurma).PK_Professor,
            .DataInicio = conf.DataInicio,
            .DataTermo = conf.DataTermo,
            .Periodo = conf.Periodo,
            .IDEscola = conf.IDEscola,
            .SumariosPorHoraInicioFim = conf.SumariosPorHoraInicioFim,
            .ValorFormulaParaMinutosTempoLetivo = conf.ValorFormulaParaMinutosTempoLetivo,
            .ConfigTotalFaltasPorAnoLectivo = conf.ConfigTotalFaltasPorAnoLectivo,
            .PkMatricula = conf.PkMatricula,
            .MinutosTempoLetivo = conf.MinutosTempoLetivo,
            .IDAnoLetivo = conf.IDAnoLetivo,
            .PeriodosEB135 = conf.PeriodosEB135,
            .PermiteEB135a = conf.PermiteEB135a
        }

        ' The exported bytes of this class, or Nothing when Generate found nothing to print, are
        ' passed to the inherited AddPage.
        Me.AddPage(Generate(meusDados, dto))
    End Sub

    ''' <summary>
    ''' Builds a new book for one class in this order: cover, then active sections sorted by Ordem,
    ''' then an index inserted after the cover. It exports in _tipo and, for PDF, appends the EB135a
    ''' PDF. It returns Nothing when only the cover would be printed.
    ''' </summary>
    Private Function Generate(dados As DadosImpressaoEB205, dto As DTOReport) As Byte()
        ' Loaded here so GenerateOutro sees the answers of this class and not those of the
        ' previously generated one.
        Me.respostasDaturma = DataAcessFactorys.ComentarioPlanoTurmaFactory.Get(dados.PkTurma, dados.Aplicacao)

        dados.Book = New Telerik.Reporting.ReportBook()
        Dim capa = Me.GenerateCapaEB205(dados)
        dados.Book.AddPage(capa)

        ' Sections with Ativo False are skipped. The displayed name is PrettyName, or Descricao
        ' when PrettyName is empty.
        For Each p In Me._plano.OrderBy(Function(x) x.Ordem)
            If p.Ativo Then
                Dim nome As String = If(String.IsNullOrEmpty(p.PrettyName), p.Descricao, p.PrettyName)
                Select Case p.Seccao

                    Case ConfiguradorPlanoTurma.Seccoes.Caracterizacao
                        ' Each generator returns Nothing when there is no data. Continue For then
                        ' drops the section entirely, so it gets no page and no index entry.
                        Dim ct = GenerateCT(dados, nome)
                        If ct Is Nothing Then Continue For
                        ct.DocumentMapText = nome
                        ' BookmarkId and DocumentMapText feed the index built after the loop. Only
                        ' reports with a BookmarkId are listed there.
                        ct.BookmarkId = "CT"
                        dados.Book.AddPage(ct)

                    Case ConfiguradorPlanoTurma.Seccoes.CalendarioEscolar
                        Dim ce = GenerateEB062(dados, nome)
                        If ce Is Nothing Then Continue For
                        ce.DocumentMapText = nome
                        ce.BookmarkId = "CEE"
                        dados.Book.AddPage(ce)

                    Case ConfiguradorPlanoTurma.Seccoes.Criterios
                        Dim c = GenerateCriterios(dados, nome)
                        If c Is Nothing Then Continue For
                        c.DocumentMapText = nome
                        c.BookmarkId = "CA"
                        dados.Book.AddPage(c)

                    Case ConfiguradorPlanoTurma.Seccoes.Horario
                        Dim h = GenerateEB067(dados, nome)
                        If h Is Nothing Then Continue For
                        h.DocumentMapText = nome
                        h.BookmarkId = "H"
                        dados.Book.AddPage(h)

                    Case ConfiguradorPlanoTurma.Seccoes.PAA
                        ' The PAA service is asked for this class's activity plan as JSON, and
                        ' BuildPAA turns it into a book. Any exception leaves the section out
                        ' while the remaining sections still render.
                        Try
                            Dim paa = PlanoDeTurma.BuildPAA.GetRPT(EB205.GetPAA(New OpcoesRelatorio With {
                                                                      .anoLetivo = dados.AnoLetivo,
                                                                      .app = If(dados.IsProfissional, AppItem.Profissional, AppItem.EnsinoBasico),
                                                                      .idTurma = dados.PkTurma
                                                                      }), dados.AnoLetivoTexto, dados.dadosEB205.NomeDaTurma, dados.dadosEB205.DiretorTurma, dados.NomeEscola, nome)

                            If paa IsNot Nothing AndAlso paa.Reports.Any Then
                                ' Only the first report of a multi-report section gets the name
                                ' and bookmark, so the index shows one entry per section.
                                paa.Reports.First.DocumentMapText = nome
                                paa.Reports.First.BookmarkId = "PAA"
                                dados.Book.AddPages(paa.Reports.ToList())
                            End If

                        Catch ex As Exception

                        End Try

                    Case ConfiguradorPlanoTurma.Seccoes.Planificacao
                        Dim pdd = GeneratePlanificacoesDasDisciplinas(dados, nome)
                        If pdd Is Nothing Then Continue For
                        pdd.DocumentMapText = nome
                        pdd.BookmarkId = "PDD"
                        dados.Book.AddPage(pdd)

                    Case ConfiguradorPlanoTurma.Seccoes.RecolhaTextoCriterios
                        Dim rt = GenerateEB030(dados, nome)
                        If rt Is Nothing Then Continue For
                        rt.DocumentMapText = nome
                        rt.BookmarkId = "RTCD"
                        dados.Book.AddPage(rt)
                    Case ConfiguradorPlanoTurma.Seccoes.Resumo
                        Dim r = GenerateEB019(dados, nome)
                        If r Is Nothing Then Continue For
                        r.DocumentMapText = nome
                        r.BookmarkId = "RTCF"
                        dados.Book.AddPage(r)
                    Case ConfiguradorPlanoTurma.Seccoes.ATAreuniao
                        Dim act = GenerateEB111_EB111b(dados, nome)
                        ' A book with no reports, for example a class with no recorded meetings,
                        ' is treated like Nothing.
                        If act Is Nothing OrElse Not act.Reports.Any Then Continue For
                        act.Reports.First.DocumentMapText = nome
                        act.Reports.First.BookmarkId = "ACT"
                        dados.Book.AddPages(act.Reports.ToList)

                    Case ConfiguradorPlanoTurma.Seccoes.AREEnovoModelo
                        Dim aree = GenerateEB199(dados, nome)
                        If aree Is Nothing OrElse Not aree.Reports.Any Then Continue For
                        aree.Reports.First.DocumentMapText = nome
                        aree.Reports.First.BookmarkId = "AREE"
                        dados.Book.AddPages(aree.Reports.ToList)
                    Case ConfiguradorPlanoTurma.Seccoes.ActividadesEnriquecimento
                        Dim act As Report = GenerateEB125(dados, nome)
                        If act Is Nothing Then Continue For
                        act.DocumentMapText = nome
                        act.BookmarkId = "AEA"
                        dados.Book.AddPage(act)
                    Case ConfiguradorPlanoTurma.Seccoes.Outro

                        ' Custom sections are built from the user's answers and the configurator
                        ' entry itself, not from the section name.
                        Dim outro = GenerateOutro(dados, p)
                        If outro Is Nothing Then Continue For
                        outro.DocumentMapText = nome
                        ' The configurator Id is used because several custom sections can coexist.
                        ' For example, Id 12 gives bookmark "BID12".
                        outro.BookmarkId = "BID" & p.Id.ToString()
                        dados.Book.AddPage(outro)
                    Case ConfiguradorPlanoTurma.Seccoes.DL54
                        Dim dl = GenerateDL54(dados, nome)
                        If dl Is Nothing Then Continue For
                        dl.DocumentMapText = nome
                        dl.BookmarkId = "DL54"
                        dados.Book.AddPage(dl)
                    Case ConfiguradorPlanoTurma.Seccoes.FaltasMotivos

                        ' Absences by reason are produced only when the chosen format is PDF. Any
                        ' other format silently skips the section.
                        If (_tipo <> DownloadContentType.PDF) Then
                            Continue For
                        End If

                        Dim ct = GenerateEB203(dados, nome)
                        If ct Is Nothing OrElse Not ct.Reports.Any Then Continue For
                        ct.Reports.First.DocumentMapText = nome
                        ct.Reports.First.BookmarkId = "MFM"
                        dados.Book.AddPages(ct.Reports.ToList)

                    Case ConfiguradorPlanoTurma.Seccoes.ComportamentoAluno

                        'Se não for PDF, não imprime
                        If (_tipo <> DownloadContentType.PDF) Then
                            Continue For
                        End If

                        Dim cct = GenerateEB113(dados, nome)
                        If cct Is Nothing Then Continue For
                        cct.DocumentMapText = nome
                        cct.BookmarkId = "RCAT"
                        dados.Book.AddPage(cct)
                End Select
            End If

        Next

        Dim eb135a As Byte() = Nothing

        ' EB135a is added only when all three hold: the format is PDF, the class allowed it in
        ' Print(), and the plan has an active EstatisticoEB135a section.
        If _tipo = DownloadContentType.PDF AndAlso dados.PermiteEB135a Then

            If _plano.Any(Function(x) x.Ativo AndAlso x.Seccao = ConfiguradorPlanoTurma.Seccoes.EstatisticoEB135a) Then

                ' Pre-school and 1st cycle classes use the EB135pri variant, and the other levels
                ' use EB135a. Both are rendered straight to PDF bytes.
                If dados.IsPreOrPri Then
                    eb135a = EB135priWH.GetReport(New List(Of Integer) From {dados.PkTurma}, dados.PeriodosEB135, DownloadContentType.PDF, dto)
                Else
                    eb135a = EB135aWH.GetReport(New List(Of Integer) From {dados.PkTurma}, dados.PeriodosEB135, DownloadContentType.PDF, dto)
                End If

            End If

        End If

        ' Counts reports other than the cover by Name. A book holding only the cover gives 0.
        Dim checkOK = dados.Book.Reports.Where(Function(rep) rep.Name <> capa.Name).Count()

        ' Nothing to print beyond the cover and no EB135a, so Nothing is returned and no index or
        ' export is made.
        If checkOK = 0 AndAlso eb135a Is Nothing Then
            Return Nothing
        End If

        ' Reports without a BookmarkId, such as the later reports of multi-report sections,
        ' produce no index line.
        Dim lsi = (From rep In dados.Book.Reports
                   Where Not String.IsNullOrEmpty(rep.BookmarkId)
                   Select New Indice(rep.BookmarkId, rep.DocumentMapText)).ToList()

        If eb135a IsNot Nothing Then
            ' The EB135a entry is appended last, matching its position in the merged PDF after the
            ' exported plan.
            lsi.Add(New Indice("EB135a", "Relatório estatístico de final de período"))
        End If

        Dim sublist As New SubIndice(lsi, dados.dadosEB205)
        sublist.PageNumberingStyle = Telerik.Reporting.PageNumberingStyle.Continue
        ' Position 1 places the index right after the cover. Continue keeps page numbers running
        ' from the cover through the index.
        dados.Book.Reports.Insert(1, sublist)

        ' Renders the whole book, cover, index and sections, in the format chosen in the dialog.
        Dim pdfPlano As Byte() = dados.Book.Export(_tipo)

        If eb135a IsNot Nothing Then
            ' eb135a is produced only for PDF, so both inputs here are PDFs and the merge appends
            ' the statistics after the plan.
            pdfPlano = InovarServices.GLOBAL_.UtilService.JuntarVariosPDFsNumSo(New List(Of Byte()) From {pdfPlano, eb135a}, False, False)
        End If

        Return pdfPlano

    End Function

    ''' <summary>
    ''' Renders a user-defined section from the answers whose IdConfigurador matches the section Id.
    ''' A section without answers is left out.
    ''' </summary>
    Private Function GenerateOutro(dados As DadosImpressaoEB205, p As ConfiguradorPlanoTurma) As Report

        Dim respostas = Me.respostasDaturma.FirstOrDefault(Function(x) x.IdConfigurador = p.Id)
        If respostas Is Nothing Then Return Nothing

        Dim nome = If(String.IsNullOrEmpty(p.PrettyName), p.Descricao, p.PrettyName)

        ' Three kinds are handled: free table, table with one row per student, and text box. Any
        ' other Tipo returns Nothing.
        Select Case p.Tipo
            Case ConfiguradorPlanoTurma.Tipos.TabelaGenerica
                Dim tbuser = New Subreport_TabelaUtilizador(p.Landscape, dados.dadosEB205)
                Dim idsLinhas As New List(Of Subreport_TabelaUtilizador.Linhas)

                ' Empty rows in both the answers and the template get one blank cell in place.
                ' This guarantees First() and the column loops below see at least one cell.
                For Each l In respostas.DadosTabela
                    If l.Count = 0 Then l.Add("")
                Next

                For Each lnew In p.DadosTabela
                    If lnew.Count = 0 Then lnew.Add("")
                Next

                ' The first template row supplies the column headings.
                Dim LC As New List(Of String)
                For Each c In p.DadosTabela.First
                    LC.Add(c)
                Next

                ' linha counts template rows including the header, so answer rows are matched by
                ' the same row index. A non-empty template cell keeps its fixed text, an empty one
                ' takes the answer at the same row and column, and a missing answer becomes "".
                ' Example: template ["Nome",""] with answers ["","Ana"] gives ["Nome","Ana"].
                Dim linha = 0
                For Each lt In p.DadosTabela
                    If p.PrimeiraLinhaCabecalho AndAlso linha = 0 Then
                        linha += 1
                    Else
                        Dim dadosNestaLinha As New List(Of String)

                        ' Template rows beyond the answered rows are printed as blanks, with one
                        ' cell per template cell.
                        If linha > respostas.DadosTabela.Count - 1 Then
                            For Each iDCol In lt
                                dadosNestaLinha.Add("")
                            Next
                        Else
                            Dim coluna = 0

                            For Each colunaVazia In lt
                                'Começar as colunas
                                If coluna > respostas.DadosTabela(linha).Count - 1 Then
                                    dadosNestaLinha.Add("")
                                ElseIf String.IsNullOrEmpty(colunaVazia) Then
                                    dadosNestaLinha.Add(respostas.DadosTabela(linha)(coluna))
                                Else
                                    dadosNestaLinha.Add(colunaVazia)
                                End If
                                coluna += 1
                            Next
                        End If

                        idsLinhas.Add(New Subreport_TabelaUtilizador.Linhas(dadosNestaLinha))
                        linha += 1
                    End If
                Next

                ' The last argument is the inverse of PrimeiraLinhaCabecalho, telling the
                ' subreport whether the headings row was consumed as a header.
                Dim d As New Subreport_TabelaUtilizador.Dados(nome, LC, idsLinhas, Not p.PrimeiraLinhaCabecalho)

                tbuser.SetSource(d)

                Return tbuser
            ' Builds one row per student, in the order set by the alphabetical and process-number
            ' flags. Students with no answer entry, or whose answer cells are all empty, are left
            ' out.
            Case ConfiguradorPlanoTurma.Tipos.TabelaGenericaComColunasPredefinidas

                Dim tbuser = New Subreport_TabelaComColunasPredefinidasUtilizador(p.Landscape, dados.dadosEB205)
                Dim idsLinhas As New List(Of Subreport_TabelaComColunasPredefinidasUtilizador.Linhas)

                ' The two branches differ only in the student service and its field names (order
                ' number, process number, enrolment id).
                If dados.Aplicacao = AppItem.EnsinoBasico Then
                    Dim sALunos As New MatriculasNovoLayoutService()
                    Dim listaAlunos = sALunos.DaListaAlunosTurmaComEncEducacao(dados.PkTurma)

                    InovarServices.GLOBAL_.UtilService.SetStudentsSorted(listaAlunos, Function(x) x.NomeAluno, Function(x) x.NumeroOrdemTurma, Function(x) x.NumeroProcesso, dados.OrdenarAlfabeticamente, dados.NumPautaProcesso)

                    If respostas.DadosTabelaAlunos.Any Then

                        For Each a In listaAlunos
                            Dim idMatricula As Integer = a.FK_Matricula

                            Dim tbComCasAluno = respostas.DadosTabelaAlunos.FirstOrDefault(Function(x) x.IdMatricula = idMatricula)

                            If tbComCasAluno IsNot Nothing Then

                                ' Example: an entry with Linhas ["", ""] counts 2 empty out of 2,
                                ' so the student is skipped.
                                If tbComCasAluno.Linhas.Where(Function(x) String.IsNullOrEmpty(x)).Count <> tbComCasAluno.Linhas.Count Then
                                    idsLinhas.Add(New Subreport_TabelaComColunasPredefinidasUtilizador.Linhas(a.NumeroOrdemTurma, a.NomeAluno, tbComCasAluno.Linhas))
                                End If

                            End If
                        Next
                    End If
                Else
                    Dim sALunos As New InovarProfissionalDAL.DAL.TurmaService()
                    Dim listaAlunos = sALunos.DaListaAlunosTurma(dados.PkTurma)

                    InovarServices.GLOBAL_.UtilService.SetStudentsSorted(listaAlunos, Function(x) x.NomeAluno, Function(x) x.NumOrdem, Function(x) x.Processo, dados.OrdenarAlfabeticamente, dados.NumPautaProcesso)

                    If respostas.DadosTabelaAlunos.Any Then

                        For Each a In listaAlunos
                            Dim idMatricula As Integer = a.IDMatricula

                            Dim tbComCasAluno = respostas.DadosTabelaAlunos.FirstOrDefault(Function(x) x.IdMatricula = idMatricula)

                            If tbComCasAluno IsNot Nothing Then

                                If tbComCasAluno.Linhas.Where(Function(x) String.IsNullOrEmpty(x)).Count <> tbComCasAluno.Linhas.Count Then
                                    idsLinhas.Add(New Subreport_TabelaComColunasPredefinidasUtilizador.Linhas(a.NumOrdem, a.NomeAluno, tbComCasAluno.Linhas))
                                End If

                            End If
                        Next
                    End If
                End If

                ' The first template row gives the predefined column headings, or Nothing when the
                ' template has no rows.
                Dim d As New Subreport_TabelaComColunasPredefinidasUtilizador.Dados(nome, p.DadosTabela.FirstOrDefault, idsLinhas)

                tbuser.SetSource(d)

                Return tbuser
            Case ConfiguradorPlanoTurma.Tipos.CaixaTexto
                ' A comment that is empty or only whitespace produces no page.
                If String.IsNullOrWhiteSpace(respostas.Comentario) Then Return Nothing

                Dim tbtexto = New Subreport_TextoUtilizador(p.Landscape, dados.dadosEB205)
                Dim d As New Subreport_TextoUtilizador.Dados(nome, respostas.Comentario)

                tbtexto.SetToReport(d)

                Return tbtexto
        End Select

        Return Nothing

    End Function

    Private Function GenerateCapaEB205(dados As DadosImpressaoEB205) As Report
        Dim rEspecifico = New EB205_PlanoTurma(dados.dadosEB205)
        Return rEspecifico
    End Function

    ''' <summary>
    ''' Class representatives summary. Basic education uses EB019 and the professional app uses
    ''' P039. Both return Nothing when there are no data rows, and Representantes is always passed
    ''' empty.
    ''' </summary>
    Private Function GenerateEB019(dados As DadosImpressaoEB205, titulo As String) As Report
        If dados.Aplicacao = AppItem.EnsinoBasico Then
            Dim d = EB019.GetDados(dados.PkTurma, "", dados.AnoLetivoTexto, dados.NumPautaProcesso, dados.OrdenarAlfabeticamente)
            If d Is Nothing OrElse d.DadosReport Is Nothing OrElse Not d.DadosReport.Any Then Return Nothing
            Dim cd = New Relatorios.Alunos.Subreport_EB019.Construtor() With {
                .Delegado = d.Construtor.Delegado,
                .DiretorTurma = d.Construtor.DiretorTurma,
                .SubDelegado = d.Construtor.SubDelegado,
                .Representantes = New List(Of String)()
            }

            Dim subreport = New Relatorios.Alunos.Subreport_EB019(cd, dados.dadosEB205, titulo)
            subreport.AddSource(d.DadosReport)
            Return subreport
        Else
            Dim d = P039.GetDados(dados.PkTurma, "", dados.AnoLetivoTexto, dados.NumPautaProcesso, dados.OrdenarAlfabeticamente)
            If d Is Nothing OrElse d.DadosReport Is Nothing OrElse Not d.DadosReport.Any Then Return Nothing
            Dim cd = New Relatorios.Alunos.Subreport_EB019.Construtor() With {
                .Delegado = d.Construtor.Delegado,
                .DiretorTurma = d.Construtor.DiretorTurma,
                .SubDelegado = d.Construtor.SubDelegado,
                .Representantes = New List(Of String)()
            }

            Dim subreport = New Relatorios.Alunos.Subreport_EB019(cd, dados.dadosEB205, titulo)
            subreport.AddSource(d.DadosReport)
            Return subreport
        End If
    End Function

    Private Function GenerateEB030(dados As DadosImpressaoEB205, titulo As String) As Report
        If dados.Aplicacao = AppItem.EnsinoBasico Then
            Dim d = EB030.GetDados(dados.PkTurma, dados.TodasAsDisciplinas, dados.AnoLetivo, dados.AnoLetivoTexto, dados.NumPautaProcesso, dados.OrdenarAlfabeticamente, dados.Dia, dados.Ase, "", dados.Pk_Ciclo, dados.NomeCurso)
            If d Is Nothing OrElse d.DadosReport Is Nothing OrElse Not d.DadosReport.Any Then Return Nothing
            ' Pk_Ciclo 1 selects the 1st cycle layout. The professional branch always passes True
            ' for that flag.
            Dim isCiclo1 = dados.Pk_Ciclo = 1
            Dim subreport = New Relatorios.Alunos.Subreport_EB030(isCiclo1, dados.dadosEB205, titulo)
            subreport.SetCabecalhoDaTabela(EB030.GetColumnNames(d.Disciplinas, dados.Ase))
            subreport.AddSource(d.DadosReport)
            Return subreport
        Else
            Dim d = P004.GetDados(dados.PkTurma, dados.TodasAsDisciplinas, dados.AnoLetivo, dados.AnoLetivoTexto, dados.NumPautaProcesso, dados.OrdenarAlfabeticamente, dados.dadosEB205.NomeDaTurma, dados.NomeEscola)
            If d Is Nothing OrElse d.DadosReport Is Nothing OrElse Not d.DadosReport.Any Then Return Nothing

            Dim subreport = New Relatorios.Alunos.Subreport_EB030(True, dados.dadosEB205, titulo)
            subreport.SetCabecalhoDaTabela(P004.GetColumnNames(d.Disciplinas, dados.Ase))
            subreport.AddSource(d.DadosReport)
            Return subreport
        End If

    End Function

    ''' <summary>
    ''' Timetable for DataHorario. Only a missing DadosReport returns Nothing here, not an empty
    ''' one.
    ''' </summary>
    Private Function GenerateEB067(dados As DadosImpressaoEB205, titulo As String) As Report
        If dados.Aplicacao = AppItem.EnsinoBasico Then
            Dim d = InovarServices.EnsinoBasico.Impressao.EB067_Report.GetDadosReport(dados.PkTurma, 0, dados.ComSabado, dados.DataHorario, dados.AnoLetivoTexto, _IncluirNomeReduzidoDocenteHorario, False)
            If d Is Nothing OrElse d.DadosReport Is Nothing Then Return Nothing
            Dim eb067 = New Subreport_EB067(dados.dadosEB205, titulo)
            ' The second argument is False for pre-school and 1st cycle classes and True for the
            ' other basic levels. The professional branch always passes True.
            eb067.SetToReport(d.TipoRelatorio, Not dados.IsPreOrPri, d.DadosReport)
            Return eb067
        Else
            Dim d = P077.GetDados(dados.PkTurma, dados.DataHorario, dados.AnoLetivoTexto, dados.AnoLetivo, _IncluirNomeReduzidoDocenteHorario)
            If d Is Nothing OrElse d.DadosReport Is Nothing Then Return Nothing
            Dim eb067 = New Subreport_EB067(dados.dadosEB205, titulo)
            eb067.SetToReport(d.TipoRelatorio, True, d.DadosReport)
            Return eb067
        End If
    End Function

    ''' <summary>
    ''' School calendar for the class, from EB062 for basic education or P010 for professional, with
    ''' no page when there are no rows.
    ''' </summary>
    Private Function GenerateEB062(dados As DadosImpressaoEB205, titulo As String) As Report
        If dados.Aplicacao = AppItem.EnsinoBasico Then
            Dim d = EB062.GetDados(dados.PkTurma, dados.OrdenarAlfabeticamente, dados.NumPautaProcesso, dados.AnoLetivoTexto, dados.dadosEB205.NomeDaTurma)
            If d Is Nothing OrElse d.DadosReport Is Nothing OrElse Not d.DadosReport.Any Then Return Nothing

            Dim subreport = New Relatorios.Alunos.Subreport_EB062(d.Construtor, dados.dadosEB205, titulo)
            subreport.AddSource(d.DadosReport)
            Return subreport
        Else
            Dim d = P010.GetDados(dados.PkTurma, dados.AnoLetivoTexto, dados.dadosEB205.NomeDaTurma)
            If d Is Nothing OrElse d.DadosReport Is Nothing OrElse Not d.DadosReport.Any Then Return Nothing

            Dim subreport = New Relatorios.Alunos.Subreport_EB062(d.Construtor, dados.dadosEB205, titulo)
            subreport.AddSource(d.DadosReport)
            Return subreport
        End If
    End Function

    Private Function GeneratePlanificacoesDasDisciplinas(dados As DadosImpressaoEB205, titulo As String) As Report
        Dim tbuser = New Subreport_PlanificacoesDasDisciplinas(dados.dadosEB205, titulo)
        Dim d = EB207.GetDataSource(dados.PkTurma, dados.TodasAsDisciplinas, dados.AnoLetivo, dados.Aplicacao)

        ' Returns Nothing unless at least one subject has planning entries.
        If Not d.Where(Function(x) x.Planificacoes.Any).Any Then
            Return Nothing
        End If

        tbuser.SetToReport(d)

        Return tbuser
    End Function

    ''' <summary>
    ''' Assessment criteria table. The newer criteria data, headed "Subdomínio/Competência", is used
    ''' when the class has criteria configured for its period organisation. Otherwise the older
    ''' instrument-based data is used.
    ''' </summary>
    Private Function GenerateCriterios(dados As DadosImpressaoEB205, titulo As String) As Report
        Dim PKOrganizacaoPeriodos As Integer = 0

        ' PKOrganizacaoPeriodos stays 0 for term-based schools and is looked up only when
        ' semesters are used.
        If Vars.SingularCases.EscolaUsaSemestres(dados.AnoLetivo) Then
            PKOrganizacaoPeriodos = New MomentosDeAvaliacaoHelper(dados.PkTurma, dados.Aplicacao).GetIdOrganizacao()
        End If

        Dim turmaTemCriterios = InovarServices.CriteriosV2.Service.TemCriteriosConfigurados(dados.PkTurma, PKOrganizacaoPeriodos, dados.Aplicacao)

        If dados.IsProfissional Then
            Dim tbuser = New Subreport_CriteriosAvaliacao(dados.dadosEB205, titulo)
            If turmaTemCriterios Then
                Dim dt = EB208.GetDataSourceProfissionalV2(dados.PkTurma, dados.AnoLetivo, False, True, 0, 0)
                ' A result where no entry has criteria produces no section.
                If Not dt.Where(Function(x) x.Criterios.Any).Any Then
                    Return Nothing
                End If
                tbuser.SetToSubTabelaCriteriosAvaliacao(dt, "Subdomínio/Competência")
            Else
                Dim dt = EB208.GetDataSourceProfissional(dados.PkTurma, dados.AnoLetivo)
                If Not dt.Where(Function(x) x.Criterios.Any).Any Then
                    Return Nothing
                End If
                tbuser.SetToSubTabelaCriteriosAvaliacao(dt, "Instrumento de avaliação")
            End If

            Return tbuser
        Else
            Dim tbuser = New Subreport_CriteriosAvaliacao(dados.dadosEB205, titulo)
            If turmaTemCriterios Then
                Dim dt = EB208.GetDataSourceV2(dados.PkTurma, dados.TodasAsDisciplinas, dados.AnoLetivo, False, True, 0, 0, 0, dados.Periodo)
                If Not dt.Where(Function(x) x.Criterios.Any).Any Then 'classes de currículo sem critérios
                    Return Nothing
                End If
                tbuser.SetToSubTabelaCriteriosAvaliacao(dt, "Subdomínio/Competência")
            Else
                Dim dt = EB208.GetDataSource(dados.PkTurma, dados.TodasAsDisciplinas, dados.AnoLetivo)
                If Not dt.Where(Function(x) x.Criterios.Any).Any Then
                    Return Nothing
                End If
                tbuser.SetToSubTabelaCriteriosAvaliacao(dt, "Instrumento de avaliação")
            End If

            Return tbuser
        End If
    End Function

    ''' <summary>
    ''' Class characterisation charts. The characterisation settings are always read through the
    ''' basic-education extra-data service, whatever dados.Aplicacao is.
    ''' </summary>
    Private Function GenerateCT(dados As DadosImpressaoEB205, titulo As String) As Report
        Dim configCaracterizacao As DataStructRegular.ConfigTurmaCaracterizacao = DirectCast(New InovarServices.DadosExtraTurmaService(), InovarServices.IDadosExtraTurmaService).Get(Of DataStructRegular.ConfigTurmaCaracterizacao)(dados.PkTurma)
        Return New PlanoDeTurma.GraficosCaracterizacaoService(dados.PkTurma, dados.Aplicacao, configCaracterizacao).GenerateRpt(dados.AnoLetivoTexto, dados.dadosEB205.DiretorTurma, dados.NomeEscola, dados.dadosEB205.NomeDaTurma, titulo)
    End Function

    Private Function GenerateDL54(dados As DadosImpressaoEB205, titulo As String) As Report
        Dim tbuser = New Subreport_DL542018(dados.dadosEB205, titulo)
        Dim d = EB209d.GetDados(dados.AnoLetivo, dados.PkTurma, dados.Aplicacao, dados.NumPautaProcesso)

        If d Is Nothing OrElse d.Dados.Count = 0 Then
            Return Nothing
        End If

        tbuser.SetToReport(d)

        Return tbuser
    End Function

    ''' <summary>
    ''' Guardian meeting minutes, one subreport per meeting of this class and application. With no
    ''' meetings it returns an empty book, which Generate skips.
    ''' </summary>
    Private Function GenerateEB199(dados As DadosImpressaoEB205, titulo As String) As ReportBook
        Dim rb As New ReportBook
        Dim rms = DB.Select() _
            .From(Tables.ReuniaoEncarregadoEducacao) _
            .Where(ReuniaoEncarregadoEducacao.Columns.Fk_Turma).IsEqualTo(dados.PkTurma) _
            .And(ReuniaoEncarregadoEducacao.Columns.Aplicacao).IsEqualTo(dados.Aplicacao) _
            .ExecuteAsCollection(Of ReuniaoEncarregadoEducacaoCollection)()

        Dim su = New InovarServices.GLOBAL_.UtilService()

        For Each rm In rms
            Dim obj = sTurmaNL.DaDadosReuniaoEncarregadoEducacao(rm.Pk_ReuniaoEncarregadoEducacao)
            Dim listOrdemTrabalho = sTurmaNL.DaListaOrdemTrabalhoReuniaoEncEdc(rm.Pk_ReuniaoEncarregadoEducacao)
            Dim listAlunosHistoricoReuniao = sTurmaNL.DaListaAlunosTurmaComHistoricoReunioesEncEdc(rm.Pk_ReuniaoEncarregadoEducacao, dados.PkTurma, dados.Aplicacao)
            ' The meeting date is spelled out in words for the minute text: year, month name, day
            ' and hour, the last followed by " horas".
            Dim obj1 = New Info() With {
                .CargoDireccao = "",
                .DiretorTurma = dados.dadosEB205.DiretorTurma,
                .Ano = su.PorExtenso2(obj.Data.Year).ToLower(),
                .Mes = su.DaNomeMes(obj.Data.Month, False),
                .DiaDoMes = su.PorExtenso2(obj.Data.Day).ToLower(),
                .HoraActa = su.PorExtenso2(obj.Data.Hour).ToLower() & " horas"
            }

            Dim nomePeriodo As String = ""
            ' The period label is the first LPeriodos tuple whose range contains the meeting date.
            ' It stays empty when no period matches.
            Dim perido = dados.LPeriodos.FirstOrDefault(Function(x) obj.Data.IsBetween(x.Item1, x.Item2))
            If perido IsNot Nothing Then
                nomePeriodo = perido.Item3
            End If

            Dim formula = InovarServices.EnsinoBasico.Impressao.EB199.GetDados(False, dados.AnoLetivo.ToString(), nomePeriodo, obj.NumAta.ToString, dados.dadosEB205.NomeDaTurma, dados.NomeCurso, obj.TextoAta, True, obj, listOrdemTrabalho, listAlunosHistoricoReuniao, True, dados.OrdenarAlfabeticamente, dados.NumPautaProcesso, dados.PkTurma, False)

            ' Meetings for which EB199.GetDados returns Nothing add no page.
            If formula IsNot Nothing Then
                Dim aree = New Subreport_EB199(dados.dadosEB205, formula, obj1, titulo, False)
                rb.AddPage(aree)
            End If
        Next
        Return rb
    End Function

    Private Function GenerateEB125(dados As DadosImpressaoEB205, titulo As String) As Report
        Dim rAtividades = New Subreport_EB125(dados.dadosEB205, titulo)
        ' Enrichment activities for the class and year. An empty result gives no section.
        Dim d = EB125.GetDados(dados.PkTurma, dados.AnoLetivo)
        If Not d.Any Then Return Nothing
        rAtividades.SetToReport(d)
        Return rAtividades
    End Function

    ''' <summary>
    ''' Class meeting minutes come from P050 for professional classes and from EB111 otherwise, each
    ''' returning a book of all the class's minutes.
    ''' </summary>
    Private Function GenerateEB111_EB111b(dados As DadosImpressaoEB205, titulo As String) As ReportBook
        Dim rb As New ReportBook

        If dados.IsProfissional Then
            Return P050.GetAllAtasDaTurma(dados, titulo)
        End If

        Return EB111.GetAllAtasDaTurma(dados, titulo)
    End Function

    Private Function GenerateEB203(dados As DadosImpressaoEB205, titulo As String) As ReportBook
        Dim serv As New InovarServices.EnsinoBasico.Impressao.EB203
        Dim d As IEnumerable(Of Tuple(Of List(Of Relatorios.Alunos.EB203_FaltasPorMotivo.Coluna), DataTable))

        If dados.Aplicacao = AppItem.EnsinoBasico Then
            ' Absences by reason are counted from the year start in DataInicio up to the current
            ' moment.
            d = serv.GetDados_Alunos_PlanoTurma(dados.PkTurma, dados.DataInicio, Date.Now, True, True, dados.OrdenarAlfabeticamente, dados.NumPautaProcesso, True)
        Else
            d = serv.GetDados_Profissional_PlanoTurma(dados.PkTurma, dados.DataInicio, Date.Now, True, True, dados.OrdenarAlfabeticamente, dados.NumPautaProcesso, dados.AnoCurricular123, True)
        End If

        If d Is Nothing OrElse Not d.Any Then
            Return Nothing
        End If

        Dim rb As New ReportBook

        ' Each tuple pairs column headings with a table. Tables that are Nothing or empty are
        ' skipped, so the book may end up with no reports.
        For Each reportData In d
            Dim dadosRepDisc = reportData.Item2

            If dadosRepDisc IsNot Nothing AndAlso dadosRepDisc.Rows.Count <> 0 Then
                Dim ReportDisc = New Subreport_EB203(dados.dadosEB205)
                ReportDisc.SetCabecalhoDaTabela(reportData.Item1)
                ReportDisc.AddSource(dadosRepDisc)

                rb.AddPage(ReportDisc)
            End If

        Next

        Return rb

    End Function

    ''' <summary>
    ''' Student behaviour records, produced only for basic education. The professional app always
    ''' gets Nothing.
    ''' </summary>
    Private Function GenerateEB113(dadosEB205 As DadosImpressaoEB205, titulo As String) As Report
        Dim serv As New InovarServices.EnsinoBasico.Impressao.EB113
        Dim d As System.Collections.Generic.List(Of Relatorios.Alunos.EB113b.Formula)
        Dim dados As ImpressoesComportamentosAlunoObject

        If dadosEB205.Aplicacao = AppItem.EnsinoBasico Then
            dados = New InovarServices.EnsinoBasico.ImpressoesComportamentosAluno().ImprimirComportamentoAluno_EB113(New List(Of Integer) From {dadosEB205.PkTurma}, dadosEB205.DataInicio, Date.Now, dadosEB205.AnoLetivo, True, Nothing, AppItem.EnsinoBasico)

            If dados Is Nothing OrElse dados.Comportamentos Is Nothing OrElse Not dados.Comportamentos.Any Then
                Return Nothing
            End If

            d = New List(Of Relatorios.Alunos.EB113b.Formula)()
            For Each c In dados.Comportamentos
                ' Each behaviour record becomes one formula row. Turma joins the year and class
                ' name with a space.
                d.Add(New Relatorios.Alunos.EB113b.Formula() With {
                            .Data = c.Data,
                            .Docente = c.Docente,
                            .NomeAluno = c.Aluno,
                            .NumAluno = c.NumProcesso,
                            .TextoComportamento = c.TextoComportamento,
                            .Grau = c.Grau,
                            .Turma = $"{c.TurmaAno} {c.Turma}",
                            .LegendaGraus = c.LegendaGraus
                        })
            Next

            If d Is Nothing OrElse Not d.Any Then
                Return Nothing
            End If

            'Junta todos os comportamentos
            Dim rep = New Relatorios.Alunos.Subreport_EB113(dadosEB205.dadosEB205, True)
            rep.SetToReport(d)

            Return rep

        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds initials from a name, skipping the connecting words de, da, do and e in any case. For
    ''' example "Plano de Turma" gives "PT", and an empty name gives "".
    ''' </summary>
    Private Function GetBookmarkIDByName(nome As String) As String
        If String.IsNullOrEmpty(nome) Then Return ""

        Dim vals = nome.Split()

        Dim toRemove = New List(Of String) From {"de", "da", "do", "e"}

        Dim stop1 = ""

        For Each val As String In vals
            If Not toRemove.Contains(val.ToLower()) Then
                Dim c = val.First.ToString().ToUpper()
                stop1 = stop1 & c
            End If
        Next

        Return stop1

    End Function

    ''' <summary>
    ''' Publishes what AddPage accumulated for all classes, named after ButtonText, and keeps the
    ''' returned bytes for the PDF property.
    ''' </summary>
    Private Sub SendReport()
        Me._pdf = PublishWithFileName(Me._send, Me._tipo, "", Me.NomeReduzidoRelatorio, True)
    End Sub

    ''' <summary>
    ''' Posts the report options as JSON to the PAA web service's "api/report/plano" route. It
    ''' returns Nothing when no endpoint is configured for WSPAA.
    ''' </summary>
    Public Shared Function GetPAA(op As OpcoesRelatorio) As String

        Dim url = New InovarMais.Core.ApiEndPoint().Get(AppItem.WSPAA)

        If url = "" Then Return Nothing

        Dim client As New RestClient(url)
        Dim request As New RestRequest("api/report/plano", Method.POST)

        request.AddHeader("apikey", "YOUR_API_KEY")
        ' The application key is obtained for the EnsinoBasico to WSPAA link, even when the plan
        ' is generated for the professional app.
        request.AddHeader("RequestAppKey", i9.endpoint.api.LigacoesAutoService.GetMyKeyToSend(AppItem.EnsinoBasico, AppItem.WSPAA))

        request.AddJsonBody(op)

        Dim response As IRestResponse = client.Execute(request)
        ' The raw response body is returned and is parsed by BuildPAA.GetRPT.
        Return response.Content
    End Function

    ''' <summary>
    ''' Per-class input shared by all section generators. Generate gives it a fresh Book,
    ''' GenerateEB199 reads LPeriodos, and the EB135a step reads PeriodosEB135 and PermiteEB135a.
    ''' </summary>
    Public Class DadosImpressaoEB205
        Public Property Aplicacao As AppItem
        Public Property PkTurma As Integer
        Public Property OrdenarAlfabeticamente As Boolean
        Public Property NumPautaProcesso As Boolean
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property ComSabado As Boolean
        Public Property Ase As Boolean
        Public Property Dia As Integer
        Public Property Pk_Ciclo As Integer
        Public Property NomeCurso As String
        Public Property TodasAsDisciplinas As Boolean
        Public Property IsPreOrPri As Boolean
        Public Property IsProfissional As Boolean
        Public Property DataHorario As Date
        Public Property dadosEB205 As Relatorios.Alunos.EB205_PlanoTurma.Construtor = New Relatorios.Alunos.EB205_PlanoTurma.Construtor
        Public Property Book As Telerik.Reporting.ReportBook
        Public Property NomeEscola As String
        Public Property IDEscola As Integer
        Public Property CargoDirecao As String
        Public Property LPeriodos As List(Of Tuple(Of Date, Date, String))
        Public Property AnoCurricular123 As Boolean
        Public Property IDDT As Integer
        Public Property DataInicio As DateTime
        Public Property DataTermo As DateTime
        Public Property Periodo As Integer
        Public Property SumariosPorHoraInicioFim As Boolean
        Public Property ValorFormulaParaMinutosTempoLetivo As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)
        Public Property ConfigTotalFaltasPorAnoLectivo As Boolean
        Public Property VFormulaPorDefeito As Boolean
        Public Property PkMatricula As Integer
        Public Property MinutosTempoLetivo As Double
        Public Property IDAnoLetivo As Integer
        Public Property DTEB047 As DataTable = New DataTable
        Public Property PeriodosEB135 As List(Of PeriodoEB135)
        Public Property PermiteEB135a As Boolean
    End Class

    ''' <summary>
    ''' Run-wide settings built once in Print(conf). PrintMassiveData rewrites IdTurma for each
    ''' class in IdsTurmas.
    ''' </summary>
    Private Class MyData
        Public Property OrdenarPautaAlfabeticamente As Boolean
        Public Property NumPautaTurmaProcesso As Boolean
        Public Property IdsTurmas As List(Of Integer) = New List(Of Integer)
        Public Property IdTurma As Integer
        Public Property Profissional As Boolean
        Public Property Ase As Boolean
        Public Property ComSabado As Boolean
        Public Property DiaCalculoIdade As Integer
        Public Property TodasDisciplinasDaTurma As Boolean
        Public Property AnoLetivo As Integer
        Public Property AnoLetivoTexto As String
        Public Property Book As Telerik.Reporting.ReportBook
        Public Property NomeEscola As String
        Public Property IDEscola As Integer
        Public Property DataHorario As DateTime
        Public Property CargoDirecao As String
        Public Property AnoCurricular123 As Boolean
        Public Property DataInicio As DateTime
        Public Property DataTermo As DateTime
        Public Property Periodo As Integer
        Public Property SumariosPorHoraInicioFim As Boolean
        Public Property ValorFormulaParaMinutosTempoLetivo As Dictionary(Of Integer, Double) = New Dictionary(Of Integer, Double)
        Public Property ConfigTotalFaltasPorAnoLectivo As Boolean
        Public Property VFormulaPorDefeito As Boolean
        Public Property PkMatricula As Integer
        Public Property MinutosTempoLetivo As Double
        Public Property IDAnoLetivo As Integer
        Public Property DTEB047 As DataTable = New DataTable
        Public Property PeriodosEB135 As List(Of PeriodoEB135)
        Public Property PermiteEB135a As Boolean
    End Class

    ''' <summary>
    ''' JSON body sent to the PAA service. Only idTurma, app and anoLetivo are set in this class, so
    ''' the other members keep their defaults: Total, AlturaRealizacao, PDF, 0, Nothing and False.
    ''' </summary>
    Public Class OpcoesRelatorio
        Public Enum TipoDadosRelatorioPAA
            Total = 0
            PropostasAprovadas = 1
            PropostasSubmetidas = 2
        End Enum

        Public Enum OrganizacaoRelatorioPAA
            AlturaRealizacao = 0
            EstruturaArea = 1
            CategoriaModalidade = 2
        End Enum

        Public Enum TipoDoc
            PDF = 0
            Word = 1
            Excel = 2
        End Enum

        Public Property idTurma As Integer

        Public Property app As AppItem

        Public Property anoLetivo As Integer
        Public Property proposta As TipoDadosRelatorioPAA
        Public Property organizacao As OrganizacaoRelatorioPAA

        Public Property tipo As TipoDoc

        Public Property periodo As Integer
        Public Property periodoStr As String

        Public Property incluirNotas As Boolean
    End Class

End Class
