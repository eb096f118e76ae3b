' Two report buttons that build pages from the current session's selection and publish them as one
' document. EB061Ex prints a descriptive summary for one or more student enrolments. Print
' validates the selection, resets the per-print audit state and opens the pre-print dialog with
' Imprime as its callback. Imprime picks the enrolments and calls ImprimeMapa for each, which adds
' one page per enrolment; after publishing, guardian address access is logged. EB062 follows the
' same flow for guardian lists, one page per class. It uses the shared GetDados, collects guardian
' ids while printing and logs them after publishing.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI
Imports i9.Services.Reports
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports InovarDal
Imports InovarDal.IdentOrmModel

''' <summary>
''' Report button for the descriptive summary; it collects guardian records while printing so their
''' address access can be logged afterwards.
''' </summary>
Public Class EB061Ex
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    ''' <summary>
    ''' Passed to PublishWithFileName. Print(send) lets an outside caller choose the value, while a
    ''' button click always resets it to True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Auto-implemented property; identifiers are case-insensitive, so the _pdf assignment in
    ''' Imprime writes its backing field with the published result.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    ''' <summary>
    ''' Audit state is filled in Print before the options dialog opens and read by SaveRGPDLog after
    ''' publishing.
    ''' </summary>
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip, _vista As String
    ''' <summary>
    ''' Gets one entry per printed enrolment, so the same guardian can appear more than once.
    ''' </summary>
    Private _encEdus As List(Of DALDTOs.DTOEncEducacao)

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The tooltip text set in the constructor doubles as the long report name.
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Also used as the page report ID and as part of the audit view name built in Print.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The report is offered only for the 1st cycle and the 2nd/3rd cycles of basic
            ' education.
            Return New NivelEnsino() {NivelEnsino.Basico_1Ciclo, NivelEnsino.Basico_2e3Ciclo}
        End Get
    End Property

    ''' <summary>
    ''' Esta rotina define que dados são necessários para aparecer na Barra de Progresso do ecrã principal de relatórios.
    ''' Seguir este padrão nos outros relatórios.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every enum member first gets a False entry, so the dictionary holds a key for all of
            ' them; only class, student, school year and all situations are then switched on.
            Dim values As New Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim e As System.Collections.IEnumerator = [Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            Do While e.MoveNext
                Dim v As ReportDataNeeded = e.Current
                values(v) = False
            Loop
            values(ReportDataNeeded.Turma) = True
            values(ReportDataNeeded.Aluno) = True
            values(ReportDataNeeded.AnoLectivo) = True
            values(ReportDataNeeded.TodasSituacoes) = True
            Return values
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, NameOf(EB061Ex))
        ButtonToolTip = "Síntese Descritiva"
        Me.SetActionToPrintClick(AddressOf PrintClick)
    End Sub

    ''' <summary>
    ''' The interactive click path always publishes with send set to True.
    ''' </summary>
    Private Sub PrintClick()
        _send = True
        Print()
    End Sub

    Private Sub Print()
        Dim sessao = SessionHelper.GetFromSession
        ' Without a class nothing is reset and the dialog is not opened.
        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        ' A fresh list per print keeps guardians from an earlier run out of this run's log.
        _encEdus = New List(Of DALDTOs.DTOEncEducacao)

        Dim vecOpcoes = {PrePrint.Opcao.Data, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC,
                         PrePrint.Opcao.ComAverbamento,
                         PrePrint.Opcao.ImpressaoContinua,
                         PrePrint.Opcao.ComMorada,
                         PrePrint.Opcao.Alinea,
                         PrePrint.Opcao.FolhaEmBrancoSeparar}
        ' Slot 0 is swapped by school year: if the school uses semesters it offers the semester
        ' intercalar choice, otherwise it keeps the date choice. The other options stay fixed.
        vecOpcoes(0) = If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(sessao.AnoLectivo.Inteiro) = True, PrePrint.Opcao.SemestreIntercalar, PrePrint.Opcao.Data)
        ' Imprime is handed over as the callback that receives the options chosen in the dialog.
        PrePrint.Open(AddressOf Imprime, vecOpcoes)
    End Sub

    Private Sub Imprime(options As PrePrintDTO)
        Dim sessao = SessionHelper.GetFromSession
        'verificar se tem data definida para o relatorio
        If AnoLectivoService.HasDataIntercalar(options.Periodo, sessao.Report.FK_Turma) = False AndAlso options.Momento Is Nothing Then
            MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do período não está definida.")
            Exit Sub
        End If

        ' All students: the class list is ordered by student name, and each student's enrolment
        ' gets its own page in that order.
        If options.TodosAlunos Then
            'Imprimir para todos os alunos
            For Each aluno As DALDTOs.DTOAlunoDaTurmaEDisciplina In (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaListaAlunosTurma(sessao.Report.FK_Turma, False).OrderBy(Function(x) x.NomeAluno)
                ImprimeMapa(aluno.FK_Matricula, sessao.Report.FK_Turma, options.Formato, options.Periodo, options.ComAverbamentos, options.ImpressaoContinua, options.ComMorada, options.Alineas, options.Momento)
            Next
        Else
            'Verificar se selecionou o aluno
            Dim alunoSelecionado = {sessao.Report.FK_Aluno, sessao.Report.FK_Matricula}
            ' Both the student and the enrolment must be set. For example, {12, 0} contains 0 and
            ' triggers the warning.
            If UiExtensions.IsIn(0, alunoSelecionado) Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If

            ' With several enrolments in the session, each key is printed as an enrolment id and
            ' the values are not used. With one enrolment, the session's FK_Matricula is used.
            If sessao.Report.Matriculas.Count > 1 Then
                'Definir por default que é para imprimir todos os periodos do aluno

                For Each matricula As KeyValuePair(Of Integer, Integer) In sessao.Report.Matriculas
                    ImprimeMapa(matricula.Key, sessao.Report.FK_Turma, options.Formato, options.Periodo, options.ComAverbamentos, options.ImpressaoContinua, options.ComMorada, options.Alineas, options.Momento)
                Next
            Else
                ImprimeMapa(sessao.Report.FK_Matricula, sessao.Report.FK_Turma, options.Formato, options.Periodo, options.ComAverbamentos, options.ImpressaoContinua, options.ComMorada, options.Alineas, options.Momento)
            End If
        End If
        ' Publishing happens once, after every page has been added by ImprimeMapa.
        _pdf = PublishWithFileName(_send, options, NomeReduzidoRelatorio)
        ' The address audit is written only when addresses were requested, even though _encEdus
        ' was filled for every page.
        If options.ComMorada Then SaveRGPDLog(_encEdus)
    End Sub

    ''' <summary>
    ''' Builds and adds the page for one enrolment. A semester moment, when given, replaces the
    ''' period as the data source, the label and the period number.
    ''' </summary>
    Private Sub ImprimeMapa(pkMatricula As Integer, pkTurma As Integer, tipo As DownloadContentType, periodo As Integer, comAverbamento As Boolean, impressaoContinua As Boolean, comMorada As Boolean, comAlineas As Boolean, momento As OrganizacaoPeriodo)
        Dim matBll As New InovarServices.EnsinoBasico.MatriculaService
        Dim bllProf As New InovarServices.EnsinoBasico.ProfessorService
        Dim bllTur As New TurmaService
        Dim nivel As String = (New InovarServices.EnsinoBasico.TurmaServiceNovoLayout).DaNivelEnsinoTurma(pkTurma)
        Dim objMat As New DALENSINOBASICO.Matricula(pkMatricula)
        Dim sessao = SessionHelper.GetFromSession
        Dim codAppSettings = ApplicationHelper.GetFromApplication

        'Contabilização de faltas
        Dim calcAulasConfigTurma As Boolean = sessao.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        ' Default period label, taken from the enrolment's own class; the moment branch overwrites
        ' it.
        Dim stringPeriodo As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(objMat.Fk_Turma, periodo)

        Dim dt0 As New Data.DataTable
        ' No moment means the regular period query. With a moment, the semester query is used, and
        ' periodo becomes momento.Id, so the synthesis lookup below uses the moment id.
        If momento Is Nothing Then
            dt0 = New InovarServices.EnsinoBasico.Impressao.EB061().Listar(pkMatricula, periodo, pkTurma, calcAulasConfigTurma, codAppSettings.Escola.Acores, True, True, comAlineas)
        Else
            dt0 = (New Semestres.Relatorios.EB061()).Listar(pkMatricula, momento, pkTurma, calcAulasConfigTurma, codAppSettings.Escola.Acores, True, True, comAlineas)
            stringPeriodo = SemestresReportsHelper.GetNomeMomento(momento.Id)
            periodo = momento.Id
        End If
        ' MedidasApoio and ApreciacaoGlobal on this object may be Nothing; the page builder turns
        ' them into empty strings.
        Dim objSint As DALENSINOBASICO.EquipaPedagogicaSintese = bllProf.DaEquipaPedagogicaSinteses(objMat.Pk_Matricula, periodo)
        'Dados do aluno
        Dim nomeAluno As String = New InovarServices.EnsinoBasico.AlunoService().ListarNomeAluno(objMat.Fk_Aluno)

        'Dados do Enc Educacao
        Dim dtEncEdu As DALDTOs.DTOEncEducacao = matBll.DaDadosEncarregadoEducacao(objMat.Fk_EncarregadoEducacao)
        Dim strEncEduNome As String = dtEncEdu.Nome
        Dim strEncEduResidencia As String = dtEncEdu.Residencia
        Dim strEncEduCp4 As String = dtEncEdu.CP4
        Dim strEncEduCp3 As String = dtEncEdu.CP3
        ' For example, CP4 "1234", CP3 "567" and locality "X" give "1234-567 X". LocalidadeEE is
        ' then left empty because the locality is already in this text.
        Dim strEncEduCodPostal As String = strEncEduCp4 & "-" & strEncEduCp3 & " " & dtEncEdu.Localidade
        ' Collected whether or not the address is shown; Imprime decides later whether to log it.
        _encEdus.Add(dtEncEdu)

        'Dados da query
        Dim alineas As String = ""
        Dim AulasPrevistas As Integer = 0

        Dim AulasDadas As Integer = 0
        Dim AulasAssistidas As Integer = 0
        Dim FaltasJustificadas As Integer = 0
        Dim FaltasInjustificadas As Integer = 0
        ' Figures come only from the first row. An empty table leaves the clauses empty and every
        ' count at 0, the fallback also passed to Try.
        If dt0.Rows.Count > 0 Then
            alineas = dt0.Rows(0).Try("Alinea")
            AulasPrevistas = dt0.Rows(0).Try("APrevistas", 0)
            AulasDadas = dt0.Rows(0).Try("ADadas", 0)
            AulasAssistidas = dt0.Rows(0).Try("AAssistidas", 0)
            FaltasJustificadas = dt0.Rows(0).Try("FJustificadas", 0)
            FaltasInjustificadas = dt0.Rows(0).Try("FInjustificadas", 0)
        End If
        'Transita
        Dim BllMatNovoLayout As New InovarServices.EnsinoBasico.MatriculasNovoLayoutService
        ' The transition mention is looked up by enrolment and class.
        Dim Transita As String = BllMatNovoLayout.ListarMencaoByIdMatricula(objMat.Pk_Matricula, pkTurma)
        'FIM Transita

        Dim isPorDia As Boolean = New InovarServices.EnsinoBasico.PDAsService().PorDia(pkTurma)
        Dim AulasOuDias As String = If(isPorDia, "DIAS DE AULAS", "AULAS")
        Dim AulasOuDiasPrevistas As String = If(isPorDia, "Previstos", "Previstas")
        Dim AulasOuDiasDadas As String = If(isPorDia, "Dados", "Dadas")
        Dim AulasOuDiasAssistidas As String = If(isPorDia, "Assistidos", "Assistidas")

        Dim AnoAluno = InovarServices.EnsinoBasico.Impressao.EB061.DaAnoAluno(objMat)

        ' Year gets " ano" appended unless it already contains "ano" ("5º" becomes "5º ano", "5º
        ' ano" stays). FTotal adds both absence types, e.g. 3 justified + 2 unjustified = 5.
        Dim row = New Relatorios.Alunos.EB061_EX.Construtor() With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .EncEducacao = strEncEduNome,
            .MoradaEE = strEncEduResidencia,
            .LocalidadeEE = "",
            .AulasOuDias = AulasOuDias,
            .AulasOuDiasAssistidas = AulasOuDiasAssistidas,
            .AulasOuDiasDadas = AulasOuDiasDadas,
            .AulasOuDiasPrevistas = AulasOuDiasPrevistas,
            .CodigoPostalEE = strEncEduCodPostal,
            .CicloEnsino = nivel,
            .Ano = If(AnoAluno.Contains("ano"), AnoAluno, AnoAluno & " ano"),
            .Turma = bllTur.DaDesignacaoTurma(pkTurma),
            .AnoLetivo = sessao.AnoLectivo.Texto,
            .Periodo = stringPeriodo,
            .NomeAluno = nomeAluno,
            .MedidasApoio = If(objSint.MedidasApoio Is Nothing, "", objSint.MedidasApoio),
            .ApreciacaoGlobal = If(objSint.ApreciacaoGlobal Is Nothing, "", objSint.ApreciacaoGlobal),
            .Alineas = alineas,
            .APrevistas = AulasPrevistas,
            .ADadas = AulasDadas,
            .AAssistidas = AulasAssistidas,
            .FJustificadas = FaltasJustificadas,
            .FInjustificadas = FaltasInjustificadas,
            .FTotal = (FaltasJustificadas + FaltasInjustificadas),
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(objMat.Fk_Nivel),
            .Transita = Transita
        }

        ' DisciplinaNaMesmaPagina is the opposite of continuous printing, and Intercalar is always
        ' False for this report.
        Dim c = New Relatorios.Alunos.EB061_EX.Configuracao() With {
            .Intercalar = False,
            .MostraAverbamento = comAverbamento,
            .DisciplinaNaMesmaPagina = Not impressaoContinua,
            .MostraMorada = comMorada
        }
        Dim r = New Relatorios.Alunos.EB061_EX(row, c)
        r.AddSource(dt0)
        AddPage(r, tipo, False)
        ' The table is disposed only after AddSource and AddPage have used it.
        dt0.Dispose()
    End Sub

    ''' <summary>
    ''' Logs access to the "Morada" field for every collected guardian; does nothing when the list
    ''' has no items.
    ''' </summary>
    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DALDTOs.DTOEncEducacao))
        If encEdus.HasItems() Then
            Dim fields = {"Morada"}.ToList
            Dim entidades = InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.EncarregadoEducacao)
            Dim list = RGPD_Helper.BuildLog(_ip, _vista, entidades, fields, _entUtilizador)
            RGPD_Helper.SaveRGPDLog(list)
        End If
    End Sub
End Class


''' <summary>
''' Report button for the guardian list, printed for one class or for every selected class.
''' </summary>
Public Class EB062
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Private _send As Boolean = True
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
    Private _entUtilizador As MembershipRolesProfiles.RGPD.RGPD_LOG_Entidade
    Private _ip, _vista As String
    ''' <summary>
    ''' Guardian ids from all printed classes; duplicates are removed in SaveRGPDLog.
    ''' </summary>
    Private _idsEncEdu As List(Of Integer)

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return MyBase.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Returns an empty array of levels.
            Return {}
        End Get
    End Property

    ''' <summary>
    ''' Esta rotina define que dados são necessários para aparecer na Barra de Progresso do ecrã principal de relatórios.
    ''' Seguir este padrão nos outros relatórios.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim values As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim e As System.Collections.IEnumerator = [Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            Do While e.MoveNext
                Dim v As ReportDataNeeded = e.Current
                values(v) = False
            Loop
            values(ReportDataNeeded.Turma) = True
            ' Needs both the single class and the multi-class selection, unlike EB061Ex.
            values(ReportDataNeeded.Turmas) = True
            Return values
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, NameOf(EB062))
        ButtonToolTip = "Relação de Encarregados de Educação"
        Me.SetActionToPrintClick(AddressOf PrintClick)
    End Sub

    Private Sub PrintClick()
        _send = True
        Print()
    End Sub

    Private Sub Print()
        ' A click message carrying the session id is published on the bus before the options
        ' dialog opens.
        Bus.Publish(Of EnsinoBasico.Msg.ClicouNumaImpressao)(New EnsinoBasico.Msg.ClicouNumaImpressao(MyBase.SessionId))
        ' The overload taking PrePrintDTO is the callback; the only option offered is the
        ' PDF/Excel format.
        PrePrint.Open(AddressOf Print, {PrePrint.Opcao.PDF_Excel})
    End Sub

    Private Sub Print(data As PrePrintDTO)
        Dim sessao = SessionHelper.GetFromSession
        ' Either a single class or at least one class in Turmas is enough to continue.
        If sessao.Report.FK_Turma = 0 AndAlso sessao.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        Cursor = Cursors.WaitCursor
        _entUtilizador = RGPD_Helper.GetEntidadeUtilizador()
        _ip = General.GetCallerIP(Me)
        _vista = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        _idsEncEdu = New List(Of Integer)
        ' A multi-class selection takes priority over FK_Turma; each class key adds its own page.
        If sessao.Report.Turmas.Count > 0 Then
            For Each curso As KeyValuePair(Of Integer, String) In sessao.Report.Turmas
                Imprime(curso.Key, data)
            Next
        Else
            Imprime(sessao.Report.FK_Turma, data)
        End If
        Cursor = Cursors.Default
        Cursor = Cursors.WaitCursor
        _pdf = Publish(_send, data)
        SaveRGPDLog(_idsEncEdu)
        Cursor = Cursors.Default
    End Sub

    Private Sub Imprime(pkTurma As Integer, opcoes As PrePrintDTO)
        Dim bllTur As New TurmaService

        ' GetDados is Shared and receives the ordering settings, school year text and class name
        ' as arguments, so it does not depend on the button's state.
        Dim dados = GetDados(pkTurma, ApplicationHelper.GetFromApplication.Config.OrdenarPautaAlfabeticamente, ApplicationHelper.GetFromApplication.Config.NumPautaTurmaProcesso, SessionHelper.GetFromSession.AnoLectivo.Texto, bllTur.DaNomeTurmaComAno(pkTurma, True))

        Dim r = New Relatorios.Alunos.EB062(dados.Construtor)
        r.AddSource(dados.DadosReport)
        AddPage(r, opcoes.Formato, False)
        ' Ids are gathered per class so one audit entry covers the whole publish.
        _idsEncEdu.AddRange(dados.Ids)
    End Sub

    ''' <summary>
    ''' Carries the page header, the typed rows and the guardian ids for one class.
    ''' </summary>
    Public Class Dados
        Property Construtor As Relatorios.Alunos.EB062.Construtor
        Property DadosReport As List(Of Relatorios.Alunos.EB062.Formula)
        Property Ids As List(Of Integer)
    End Class

    Public Shared Function GetDados(PkTurma As Integer, OrdenarPautaAlfabeticamente As Boolean, NumPautaTurmaProcesso As Boolean, AnoLetivoTexto As String, Turma As String) As Dados
        Dim dtRelacao01 As Data.DataTable = (New ImpressoesService).ImprimirRelacaoEncarregadosEducacao(PkTurma, OrdenarPautaAlfabeticamente, NumPautaTurmaProcesso)

        ' Renamed before ToTypedList, so the typed rows see NProcesso and Email instead of the
        ' original headers.
        dtRelacao01.Columns("Nº processo").ColumnName = "NProcesso"
        dtRelacao01.Columns("E-mail").ColumnName = "Email"

        Dim EncarregadoEducacao1, ContactoEE1, EncarregadoEducacao2, ContactoEE2 As String
        EncarregadoEducacao1 = ""
        ContactoEE1 = ""
        EncarregadoEducacao2 = ""
        ContactoEE2 = ""
        ' Rows with a representative or a contact fill the two header slots in order. Three
        ' matches fill both and ignore the third; no match leaves both empty.
        Dim results = dtRelacao01.Select("RepresentanteDosPais <> '' OR ContactoEE <> ''")
        If results.Count >= 1 Then
            With results(0)
                EncarregadoEducacao1 = .Item("RepresentanteDosPais")
                ContactoEE1 = .Item("ContactoEE")
            End With
        End If
        If results.Count >= 2 Then
            With results(1)
                EncarregadoEducacao2 = .Item("RepresentanteDosPais")
                ContactoEE2 = .Item("ContactoEE")
            End With
        End If

        Dim rel = New Relatorios.Alunos.EB062.Construtor() With {
            .AnoLetivo = AnoLetivoTexto,
            .ContactoEE = ContactoEE1,
            .RepresentanteEncarregadoEducacao = EncarregadoEducacao1,
            .ContactoEE2 = ContactoEE2,
            .RepresentanteEncarregadoEducacao2 = EncarregadoEducacao2,
            .Turma = Turma
        }
        Dim data = dtRelacao01.ToTypedList(Of Relatorios.Alunos.EB062.Formula)()
        dtRelacao01.Dispose()
        Return New Dados() With {.Construtor = rel, .DadosReport = data, .Ids = dtRelacao01.Distinct("Fk_EncarregadoEducacao")}
    End Function

    Protected Sub SaveRGPDLog(idsEncEdu As IEnumerable(Of Integer))
        ' Logs the "Morada" and "Contactos" fields. Ids are made distinct first because a guardian
        ' can appear in several classes.
        If idsEncEdu.HasItems Then
            Dim fields = {"Morada", "Contactos"}.ToList
            Dim queryAlus = idsEncEdu.Distinct().ToList()
            Dim entidades = InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(queryAlus)
            Dim list = InovarServices.RGPD_Helper.BuildLog(_ip, "LandaRia", _vista, _entUtilizador, entidades, fields)
            RGPD_Helper.SaveRGPDLog(list)
        End If
    End Sub
End Class
