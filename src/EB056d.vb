' Builds a per-student assessment record report, including ECT and PAF values, as a report button
' that can run from a click or from the email communications flow. Print captures audit context
' and then either prints at once with preset options (email flow) or checks that a class is chosen
' and opens a pre-print dialog whose callback is Imprime. Imprime checks the student selection,
' stores the class levels and cycle in fields, and runs PrintMassiveData. On the email flow that
' call is synchronous; otherwise it runs as a background task with DoFinalWork as its completion.
' PrintMassiveData calls ImprimeMapa once per enrolment, and each call adds one page and collects
' guardian data into _encEdus. DoFinalWork then publishes the file and, when the address was
' requested, writes the data-protection log.
Imports Gizmox.WebGUI.Forms

Imports Relatorios.Alunos.Enums
Imports InovarAlunos.Relatorios.Crystal
Imports InovarMais.Core.Shared.Enums
Imports InovarServices
Imports InovarServices.DALDTOs



Imports Relatorios.Alunos
Imports Relatorios.Alunos.ParametroAvaliacao
Imports InovarServices.EnsinoBasico
Imports InovarDal.DALENSINOBASICO
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.GLOBAL_
Imports Telerik.Reporting
Imports InovarDal.DALIDENT
Imports i9.Services.AtividadesExtra
Imports i9.Services.AtividadesExtra.Services
Imports InovarMais.Core.Shared
Imports InovarMais.Core
Imports InovarServices.Extensions
Imports InovarMais.Core.Web.Extensions
Imports System.Web.UI.WebControls
Imports EnsinoBasico.Msg
Imports InovarServices.RGPD_Helper
Imports MembershipRolesProfiles.RGPD
Imports MembershipRolesProfiles
Imports EnsinoBasico.Vars
Imports System.ComponentModel


Public Class EB056d
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Settings for one print run. A single instance is reused for the whole batch, and
    ''' PrintMassiveData overwrites PK_Matricula before each page.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Sub New(pkMatricula As Integer, datasPeriodos As List(Of Date), comAlineas As Boolean)
            _ListaDatasPeriodos = datasPeriodos
            Me.PK_Matricula = pkMatricula
            Me.comAlineas = comAlineas
        End Sub

        Public Property PK_Matricula As Integer

        ''' <summary>
        ''' Period dates, fixed at construction. ImprimeMapa turns them into the start and end dates
        ''' for the chosen period.
        ''' </summary>
        Private _ListaDatasPeriodos As List(Of Date)

        Public ReadOnly Property ListaDatasPeriodos As List(Of Date)
            Get
                Return _ListaDatasPeriodos
            End Get
        End Property

        Public Property TodosAlunos As Boolean
        Public Property Matriculas As List(Of Integer)

        Public Property ComMorada As Boolean
        Public Property comAlineas As Boolean
    End Class

    ''' <summary>
    ''' Overwritten by Print(send) and passed to PublishWithFileName in DoFinalWork.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only by DoFinalWork, so PDF returns Nothing until a run has finished.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Private _entUtilizador As RGPD_LOG_Entidade
    Private _ip As String
    Private _vista As String
    Private _encEdus As List(Of DTOEncEducacao)
    ''' <summary>
    ''' When True, the dialog offers global evaluations and domain grades, and Listar_Basico
    ''' receives True for the matching argument.
    ''' </summary>
    Private _comParametros As Boolean = True

    Public Sub New()
        ButtonText = "EB056d"
        ButtonToolTip = "Registo de Avaliação (com ECT e PAF)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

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

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Imprime shows the no-student warning only while this is True. The email flow sets it to
    ''' False.
    ''' </summary>
    Private _showWarning As Boolean

    Private _tipo As DownloadContentType

    Private _extensao As String

    <Browsable(False)>
    Public WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.QUALITATIVA_APENAS_E_PRE}
        End Get
    End Property

    ''' <summary>
    ''' The audit fields are refreshed on every click, and _encEdus is reset so that each run logs
    ''' only its own guardians.
    ''' </summary>
    Private Sub Print()
        Bus.Publish(New ClicouNumaImpressao(SessionId))
        _showWarning = True

        Dim sh = SessionHelper.GetFromSession()

        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _encEdus = New List(Of DTOEncEducacao)

        ' The email flow skips the dialog. It uses options from SetPreConfigs, or a default of
        ' selected students only when none were set.
        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False

            If options Is Nothing Then
                SetPreConfigs(New PrePrintDTO With {.TodosAlunos = False})
            End If
            Imprime(options)
            Exit Sub
        End If

        ' A single class or a list of classes must be in the session report. Otherwise only a
        ' warning is shown.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            Dim ops = New List(Of PrePrint.Opcao) From {PrePrint.Opcao.Data, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.NumeroAluno, PrePrint.Opcao.ImprimeNivelAno, PrePrint.Opcao.ComMorada}

            ' Replaces the placeholder first option with a semester or trimester period choice,
            ' depending on the school year.
            ops(0) = If(SingularCases.EscolaUsaSemestres(sh.AnoLectivo.Inteiro), PrePrint.Opcao.PeriodoSemetre, PrePrint.Opcao.PeriodoTrimestre)

            If _comParametros Then
                ops.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
                ops.Add(PrePrint.Opcao.DominiosNotas)
            End If

            ' The dialog calls Imprime with the options the user picked.
            PrePrint.Open(AddressOf Imprime, ops.ToArray())
        End If
    End Sub

    ''' <summary>
    ''' Set only through SetPreConfigs. Imprime's parameter of the same name hides this field inside
    ''' that method.
    ''' </summary>
    Private options As PrePrintDTO


    ''' <summary>
    ''' Filled in Imprime before any page is built. ImprimeMapa reads its Pre, CEI and TEIP entries
    ''' by key.
    ''' </summary>
    Private _niveis As Dictionary(Of NivelEnsino, Boolean)
    Private _ciclo As String

    Private Sub Imprime(options As PrePrintDTO)
        _tipo = options.Formato
        _extensao = options.Extensao
        Dim sh = SessionHelper.GetFromSession()

        If Not options.TodosAlunos AndAlso sh.Report.Matriculas.Count = 0 Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If
        Else
            Dim ialuno = New IdentAluno(sh.Report.FK_Aluno)

            Dim det = New MyData(sh.Report.FK_Matricula, UtilsNewLayout.DaListaDatasPeriodos(), options.Alineas)
            det.PrePrintConfis = options
            det.TodosAlunos = options.TodosAlunos
            det.Matriculas = sh.Report.Matriculas.Keys.ToList()
            det.ComMorada = options.ComMorada

            Dim tservice = New TurmaServiceNovoLayout
            Dim oldService = New InovarServices.EnsinoBasico.TurmaService

            _niveis = tservice.VerificaAnoTurmaPelaTurma(sh.Report.FK_Turma)
            _ciclo = tservice.DaNivelEnsinoTurma(sh.Report.FK_Turma)

            ' The email flow needs the result before returning, so it runs inline. Otherwise the
            ' pages are built in a background task and DoFinalWork runs on completion.
            If ReportingHelper.From_Comunicacoes_Email Then
                PrintMassiveData(det)
                DoFinalWork(det)
            Else
                Dim wk = New ASyncTask(300, "", Nothing)
                wk.Run(AddressOf PrintMassiveData, det, Sub() DoFinalWork(det))
            End If
        End If
    End Sub

    Private Sub PrintMassiveData(param As Object)
        Dim det = DirectCast(param, MyData)

        Dim current As DTOAlunoDaTurmaEDisciplina
        If det.TodosAlunos Then
            Dim t As Integer = SessionHelper.GetFromSession.Report.FK_Turma
            For Each current In New TurmaServiceNovoLayout().DaListaAlunosTurma(t, New Integer() {1, 6, 8}).OrderBy(Function(x) x.NomeAluno)
                det.PK_Matricula = current.FK_Matricula
                ImprimeMapa(det)
            Next
        Else
            If det.Matriculas.Count > 0 Then
                For Each pkMatricula As Integer In det.Matriculas
                    det.PK_Matricula = pkMatricula
                    ImprimeMapa(det)
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs only after every page has been added. Guardian data is collected on every page, but it
    ''' is logged only when the address was requested.
    ''' </summary>
    Private Sub DoFinalWork(param As MyData)
        _pdf = PublishWithFileName(_send, _tipo, _extensao, NomeReduzidoRelatorio, False)

        If param.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub

    Private Sub ImprimeMapa(obj As MyData)
        Dim tservice = New InovarServices.EnsinoBasico.TurmaService
        Dim utilSvc = New InovarServices.GLOBAL_.UtilService

        ' Defaults to an empty result. An empty Item2 later turns off MostraTransita, and a null
        ' date adds no suffix.
        Dim dataTransita As Tuple(Of String, String, Date?) = Tuple.Create("", "", CType(Nothing, Date?))

        ' Pre-school classes skip the transition lookup and keep the empty default.
        If Not _niveis(NivelEnsino.Pre) Then
            Dim mservice = New MatriculaService
            dataTransita = mservice.ListarAverbamentoDoAluno(obj.PK_Matricula, obj.PrePrintConfis.Periodo)
        End If

        Dim matricula = New InovarDal.DALENSINOBASICO.Matricula(obj.PK_Matricula)
        Dim aluno = New IdentAluno(matricula.Fk_Aluno)


        Dim habilitacao = ECTService.GetHabilitacao(obj.PK_Matricula)

        Dim periodo = SemestresReportsHelper.GetPeriodoSemestreOuNormal(matricula.Fk_Turma, obj.PrePrintConfis.Periodo, obj.MySession.AnoLectivo.FimPeriodo(obj.PrePrintConfis.Periodo))

        ' DataTermo from this result serves both as the data cut-off in Listar_Basico and as the
        ' end date for the evaluation lookup.
        Dim datas = Helper.BuildDatasPeriodos(obj.PrePrintConfis.Periodo, obj.ListaDatasPeriodos, True)

        ' The table is disposed after its page is added, so AddPage must use it inside this block.
        Using dt = New InovarServices.EnsinoBasico.Impressao.EB056().Listar_Basico(matricula.Fk_Turma, obj.PK_Matricula, obj.PrePrintConfis.Periodo, obj.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(matricula.Fk_Turma), _comParametros, True, obj.comAlineas, datas.DataTermo)
            ' Fills the named evaluation and absence columns of dt for this student and period.
            ConsultaService.GetAvaliacaoParaReports(dt, matricula.Fk_Aluno, obj.MySession.AnoLectivo.Inteiro, obj.PrePrintConfis.Periodo, datas.DataInicio, datas.DataTermo, True, "Disciplina", "SinteseDescritiva", "Avaliacao_Qualitativa", "F_Justificadas", "F_InJustificadas", "F_Total")

            Dim anoEscolarNivel = New NomeAnoEscolar(matricula.Fk_Nivel)
            Dim nomeAnoTurma = New NomeAnoEscolar(matricula.Fk_AnoNaTurma)
            Dim nomeEE = ""
            Dim moradaEE = ""
            Dim localidadeEE As String = ""

            Dim cpEE = ""

            ' Example: CP4 "1234", CP3 "567" and Localidade "Town" give cpEE "1234-567 Town". The
            ' locality is already inside cpEE, so localidadeEE stays empty.
            Dim encs = New MatriculaService().DaDadosEncarregadoEducacao(matricula.Fk_EncarregadoEducacao)
            nomeEE = encs.Nome
            moradaEE = encs.Residencia
            cpEE = $"{encs.CP4}-{encs.CP3} {encs.Localidade}"

            ' Added even when the address is not printed. SaveRGPDLog only runs when ComMorada is
            ' set.
            _encEdus.Add(encs)

            Dim alineas = ""

            ' Only the first row's Alinea value is used, and an empty table leaves it empty.
            If dt.Rows.Count > 0 Then
                alineas = InovarMais.Core.Extensions.Data.DataRows.Try(dt.Rows(0), "Alinea")
            End If

            Dim equipa = New InovarServices.EnsinoBasico.ProfessorService().DaEquipaPedagogicaSinteses(matricula.Pk_Matricula, obj.PrePrintConfis.Periodo)


            Dim nivel As String
            ' CEI and TEIP classes show "--". Otherwise the level name is shown, and with
            ' ImprimirNivelAno it becomes "level/class year", for example "A" and "B" give "A/B".
            nivel = If(_niveis(NivelEnsino.CEI) OrElse _niveis(NivelEnsino.TEIP), "--", anoEscolarNivel.Designacao)

            If obj.PrePrintConfis.ImprimirNivelAno Then
                nivel = If(_niveis(NivelEnsino.CEI) OrElse _niveis(NivelEnsino.TEIP), "--", anoEscolarNivel.Designacao & "/" & nomeAnoTurma.Designacao)
            End If

            ' NProcesso uses the process number when NumeroAluno is 0 and the class order number
            ' otherwise. Transita appends " - date" only when EData accepts Item3.
            Dim c = New EB056_ELRALOR.Construtor With {
            .Alineas = alineas,
            .NomeAluno = aluno.Nome,
            .Ano = tservice.DaNomeAnoTurmaFormatado(matricula.Fk_Turma),
            .AnoLetivo = obj.MySession.AnoLectivo.Texto,
            .ApreciacaoGlobal = equipa.ApreciacaoGlobal,
            .CicloEnsino = _ciclo,
            .CodigoPostalEE = cpEE,
            .EncEducacao = nomeEE,
            .IDRelatorio = NomeReduzidoRelatorio,
            .LocalidadeEE = localidadeEE,
            .MedidasApoio = equipa.MedidasApoio,
            .MoradaEE = moradaEE,
            .Nivel = nivel,
            .NProcesso = If(obj.PrePrintConfis.NumeroAluno = 0, aluno.NumeroProcesso, matricula.NumeroOrdemTurma),
            .Periodo = periodo.Nome,
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(matricula.Fk_Nivel),
            .Transita = dataTransita.Item2 & If(utilSvc.EData(dataTransita.Item3), " - " & dataTransita.Item3, ""),
            .Turma = tservice.DaDesignacaoTurma(matricula.Fk_Turma),
            .PAF = habilitacao.Paf,
            .ECT = habilitacao.Ect
        }
            ' DisciplinaNaMesmaPagina is the inverse of continuous printing, so continuous output
            ' lets subjects flow across pages.
            Dim ct = New EB056_ELRALOR(c, New EB056_ELRALOR.Configuracao With {.MostraAvaliacaoGlobal = obj.PrePrintConfis.ComAvaliacoesGlobais, .MostraDominio = obj.PrePrintConfis.MostraDominio, .MostraNotaDominio = obj.PrePrintConfis.MostraNotaDoDominio, .MostraTransita = dataTransita.Item2 <> "", .DisciplinaNaMesmaPagina = Not obj.PrePrintConfis.ImpressaoContinua, .NumeroAluno = obj.PrePrintConfis.NumeroAluno})
            ct.AddSource(dt)

            If obj.PrePrintConfis.ComAvaliacoesGlobais Then
                ct.AddSourceToAvaliacaoGlobal(obj.GetAvaliacaoGlobal(matricula.Pk_Matricula, obj.PrePrintConfis.Periodo, False))
            End If

            ' Appends this student's page to the document that DoFinalWork publishes.
            AddPage(ct, _tipo, False)
        End Using
    End Sub

    ''' <summary>
    ''' Does nothing for an empty list. Otherwise it logs every collected guardian with "Morada" as
    ''' the only sensitive field.
    ''' </summary>
    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        If encEdus.HasItems Then
            Dim camposSensiveis = New List(Of String) From {"Morada"}

            Dim logs = RGPD_Helper.BuildLog(_ip, _vista, GetEntidadesFromEncEdus(encEdus, BdItem.dados), camposSensiveis, _entUtilizador)

            RGPD_Helper.SaveRGPDLog(logs)
        End If
    End Sub

    ''' <summary>
    ''' Starts with every enum value set to False, then marks the five inputs this report reads as
    ''' True.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dicNeededData As Dictionary(Of ReportDataNeeded, Boolean) = New Dictionary(Of ReportDataNeeded, Boolean)()

            For Each dataType As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                dicNeededData(dataType) = False
            Next
            dicNeededData(ReportDataNeeded.Turma) = True
            dicNeededData(ReportDataNeeded.AnoLectivo) = True
            dicNeededData(ReportDataNeeded.Aluno) = True
            dicNeededData(ReportDataNeeded.Alunos) = True
            dicNeededData(ReportDataNeeded.TodasSituacoes) = True

            Return dicNeededData
        End Get
    End Property

    ''' <summary>
    ''' Called before Print on the email flow so that Print can skip the dialog.
    ''' </summary>
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub
End Class
