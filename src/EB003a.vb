' Builds the interim descriptive synthesis report, one page per student enrolment, and publishes
' the pages as one document returned by the PDF property. A constructor flag marks it as interim,
' which appends " Intercalar" to the period label and hides progression. Three entry points lead
' into ImprimeMapa and then Finish: a click opens the PrePrint dialog, whose Generate callback
' runs on an ASyncTask; the email path runs directly with preset options; and PrintComunicacoes
' prints one enrolment from a caller-supplied DTOReport. Each entry point prints only when the
' period has an interim date for the class or an interim moment was chosen.
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.Inovar
Imports InovarMais.Core.Extensions
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing


Public Class EB003a
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IAmReportComunicacoes
    ''' <summary>
    ''' Session used by Print for the class check and the semester test; PrintComunicacoes sets it
    ''' from the caller's DTOReport instead. ImprimeMapa reads the session through data.dtoReport,
    ''' not this field.
    ''' </summary>
    Private _mysession As SessionHelper
    ''' <summary>
    ''' _send is passed to PublishWithFileName in Finish; _pdf holds the result, and
    ''' PrintComunicacoes resets it to Nothing at the start of each call.
    ''' </summary>
    Private _send As Boolean = True, _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property
    ''' <summary>
    ''' When True, the dialog also offers global assessments and domain marks, and True is passed to
    ''' both Listar sources.
    ''' </summary>
    Private _comParametros As Boolean = True
    ''' <summary>
    ''' Set once by the constructor. It appends " Intercalar" to the period label, is passed to the
    ''' report as Intercalar, and turns progression off.
    ''' </summary>
    Private _intercalares As Boolean = False
    Public Sub New(ByVal intercalares As Boolean)
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB003a")
        ButtonToolTip = "Síntese Descritiva (Avaliações Intercalares)"
        Me.SetActionToPrintClick(AddressOf Print)
        _intercalares = intercalares
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property
    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub
    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            Me._comParametros = value
        End Set
    End Property
    ''' <summary>
    ''' Levels of the first, second and third cycles, including their adult courses.
    ''' </summary>
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                   NivelEnsino.EnsinoBasico1Ciclo_E_Primaria,
                    NivelEnsino.EnsinoBasico1Ciclo_E_Primaria_CursoDeAdultos,
                    NivelEnsino.EnsinoBasico2CicloNovo, NivelEnsino.EnsinoBasico2CiclosPLANOANUAL, NivelEnsino.EnsinoBasico2Ciclo_E_Preparatoria_CursoDeAdultos,
                    NivelEnsino.EnsinoBasico3Ciclo, NivelEnsino.EnsinoBasico3Ciclo_CursoDeAdultos}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded key is present; only class, student and school year are marked
    ''' required.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim toRet As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each data As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                toRet(data) = False
            Next
            toRet(ReportDataNeeded.Turma) = True
            toRet(ReportDataNeeded.Aluno) = True
            toRet(ReportDataNeeded.AnoLectivo) = True
            Return toRet
        End Get
    End Property
    ''' <summary>
    ''' Preset options; when set, the email path and PrintComunicacoes use them in place of defaults
    ''' or the caller's options.
    ''' </summary>
    Dim options As PrePrintDTO
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub
    ''' <summary>
    ''' False on the email and communications paths, which makes the print loops call
    ''' HideWarningMessage.
    ''' </summary>
    Dim _showWarning As Boolean
    Private Overloads Sub Print()
        _showWarning = True
        _mysession = SessionHelper.GetFromSession
        ' Email sending bypasses the class check and the dialog, and runs Imprime and Finish
        ' directly without an ASyncTask.
        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False
            If (options Is Nothing) Then
                SetPreConfigs(New PrePrintDTO With {
                      .MostraDominio = False,
                      .MostraNotaDoDominio = False})
            End If
            Dim data As New MyDTO
            data.dtoReport.PrePrintConfis = options
            data.TituloDocente = Global.InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(CObj(data.dtoReport.MySession.Report.FK_Turma)).Fk_Ano)

            ' Printing needs an interim date for the period and class, or a chosen interim moment;
            ' with neither, a warning is shown and nothing is published.
            If (Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(options.Periodo, data.dtoReport.MySession.Report.FK_Turma) AndAlso (options.MomentoIntercalar Is Nothing)) Then
                MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do " & Resources.Lang.Periodo.ToLower & " não está definida.")
                Return
            End If


            Me.Imprime(data)
            Me.Finish(data)
            Return
        End If

        ' A zero class key means no class is selected, so the dialog is never opened.
        If _mysession.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If
        ' The first entry, Data, is only a placeholder; the next line replaces it with the cycle
        ' option that fits the school year.
        Dim coll As List(Of PrePrint.Opcao) = {PrePrint.Opcao.Data, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.ImpressaoContinua,
                                                    PrePrint.Opcao.FolhaEmBrancoSeparar}.ToList
        ' E.g. for a school using semesters in this year, the dialog gets
        ' CiclosDeEscolaridade_Intercalar_Semestre first; otherwise it gets CiclosDeEscolaridade.
        coll(0) = If(Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro), PrePrint.Opcao.CiclosDeEscolaridade_Intercalar_Semestre, PrePrint.Opcao.CiclosDeEscolaridade)
        If Me._comParametros Then
            coll.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
            coll.Add(PrePrint.Opcao.DominiosNotas)
        End If
        PrePrint.Open(AddressOf Generate, coll.ToArray())
        Return
    End Sub
    Private Sub Generate(ByVal data As PrePrintDTO)
        Dim MDTO As New MyDTO
        MDTO.dtoReport.PrePrintConfis = data

        Dim titulo = Global.InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(CObj(MDTO.dtoReport.MySession.Report.FK_Turma)).Fk_Ano)
        MDTO.TituloDocente = titulo

        If (Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(MDTO.dtoReport.PrePrintConfis.Periodo, MDTO.dtoReport.MySession.Report.FK_Turma) AndAlso (MDTO.dtoReport.PrePrintConfis.MomentoIntercalar Is Nothing)) Then
            MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do " & Resources.Lang.Periodo.ToLower & " não está definida.")
            Return
        End If

        Dim tarefa As New ASyncTask(300)
        tarefa.Run(If(MDTO.dtoReport.PrePrintConfis.TodosAlunos, Sub() ImprimeTurma(MDTO), Sub() Imprime(MDTO)), Sub() Finish(MDTO))
    End Sub
    ''' <summary>
    ''' One page per student of the session's class, ordered by NomeAluno.
    ''' </summary>
    Private Sub ImprimeTurma(ByVal data As MyDTO)
        For Each aluno In (From x In New TurmaServiceNovoLayout().DaListaAlunosTurma(data.dtoReport.MySession.Report.FK_Turma, False)
                           Order By x.NomeAluno)
            ImprimeMapa(aluno.PK_Aluno, aluno.FK_Matricula, data.dtoReport.MySession.Report.FK_Turma, data)
        Next
        If Not _showWarning Then HideWarningMessage()
    End Sub
    ''' <summary>
    ''' Writes the selected enrolment and student into Matriculas (enrolment key to student key),
    ''' replacing any entry with that key, and prints each pair whose keys are both non-zero.
    ''' </summary>
    Private Sub Imprime(ByVal data As MyDTO)
        Dim listMatriculas = data.dtoReport.MySession.Report.Matriculas
        listMatriculas(data.dtoReport.MySession.Report.FK_Matricula) = data.dtoReport.MySession.Report.FK_Aluno
        For Each kvp In listMatriculas
            If (Not (0).IsIn(kvp.Value, kvp.Key)) Then
                ImprimeMapa(kvp.Value, kvp.Key, data.dtoReport.MySession.Report.FK_Turma, data)
            End If
        Next
        If Not _showWarning Then HideWarningMessage()
    End Sub
    ''' <summary>
    ''' Adds one page. Team remarks, data source and period label default to the period; for a
    ''' semester school with a chosen interim moment, all three come from that moment instead.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal pkAluno As Integer, ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal data As MyDTO)
        Dim nivelEnsinoDaTurma = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)
        Dim utils As New Global.InovarServices.GLOBAL_.UtilService

        Dim servicoTurma = New InovarServices.EnsinoBasico.TurmaService()
        Dim eqp = (New ProfessorService).DaEquipaPedagogicaSintesesIntercalar(pkMatricula, data.dtoReport.PrePrintConfis.Periodo)

        Dim recomendations = eqp.MedidasApoio
        Dim apreciacaoGlobal = eqp.ApreciacaoGlobal

        Dim calculaAulasPelosSumarios As Boolean = data.dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        ' E.g. period 2 with _intercalares True gives the period text followed by " Intercalar";
        ' the semester branch overwrites this with the moment's name.
        Dim periodo = data.dtoReport.PrePrintConfis.Periodo.ToStringPeriodo() & If(_intercalares, " Intercalar", "")

        ' Both branches below replace this empty table.
        Dim sourceToReport As New DataTable
        If Vars.SingularCases.EscolaUsaSemestres(data.dtoReport.MySession.AnoLectivo.Inteiro) AndAlso (data.dtoReport.PrePrintConfis.MomentoIntercalar IsNot Nothing) Then
            sourceToReport = New Semestres.Relatorios.EB003a().Listar(pkMatricula, data.dtoReport.PrePrintConfis.MomentoIntercalar, pkTurma, calculaAulasPelosSumarios, _comParametros, True)
            periodo = SemestresReportsHelper.GetNomeMomento(data.dtoReport.PrePrintConfis.MomentoIntercalar.Id)
            Dim eqpSem = (New Global.InovarServices.EnsinoBasico.ProfessorService).DaEquipaPedagogicaSinteses(pkMatricula, data.dtoReport.PrePrintConfis.MomentoIntercalar.Id)
            recomendations = eqpSem.MedidasApoio
            apreciacaoGlobal = eqpSem.ApreciacaoGlobal
        Else
            sourceToReport = New Global.InovarServices.EnsinoBasico.Impressao.EB003A().Listar(pkMatricula, data.dtoReport.PrePrintConfis.Periodo, pkTurma, calculaAulasPelosSumarios, _comParametros, True)
        End If
        Dim nomeAluno As String = New Global.InovarServices.EnsinoBasico.AlunoService().ListarNomeAluno(pkAluno)
        Dim alinea As String = ""
        If sourceToReport.Rows.Count > 0 Then
            ' Alinea comes from the first row; it stays empty when the source has no rows.
            alinea = sourceToReport.Rows(0).Item("Alinea")
        End If
        ' Transita is always empty here, and MostraTransita is True only for a non-interim report
        ' in period 3.
        Dim relatorio As New Relatorios.Alunos.EB003(New Relatorios.Alunos.EB003.Construtor With {
                                                 .IDRelatorio = NomeReduzidoRelatorio,
                                                    .CicloEnsino = nivelEnsinoDaTurma,
                                                    .AnoLetivo = data.dtoReport.MySession.AnoLectivo.Texto,
                                                    .Periodo = periodo,
                                                    .NomeAluno = nomeAluno,
                                                    .Ano = servicoTurma.DaNomeAnoTurma(pkTurma),
                                                    .Turma = servicoTurma.DaDesignacaoTurma(pkTurma),
                                                    .Alineas = alinea,
                                                    .MedidasApoio = recomendations,
                                                    .Transita = "",
                                                    .TituloDocente = data.TituloDocente,
                                                    .ApreciacaoGlobal = apreciacaoGlobal},
                                                 New Relatorios.Alunos.EB003.Configuracao With {
                                                    .MostraTransita = (Not _intercalares) AndAlso (data.dtoReport.PrePrintConfis.Periodo = 3),
                                                    .Intercalar = _intercalares,
                                                    .MostraNotaDominio = data.dtoReport.PrePrintConfis.MostraNotaDoDominio,
                                                    .MostraDominio = data.dtoReport.PrePrintConfis.MostraDominio,
                                                    .MostraAvaliacaoGlobal = data.dtoReport.PrePrintConfis.ComAvaliacoesGlobais,
                                                    .DisciplinaNaMesmaPagina = Not data.dtoReport.PrePrintConfis.ImpressaoContinua})
        relatorio.AddSource(sourceToReport)
        ' Without a moment, the global assessment is read by period with True as the third
        ' argument; with one, it is read by the moment's Id with False.
        If data.dtoReport.PrePrintConfis.ComAvaliacoesGlobais Then
            If (data.dtoReport.PrePrintConfis.MomentoIntercalar Is Nothing) Then
                relatorio.AddSourceToAvaliacaoGlobal(data.dtoReport.GetAvaliacaoGlobal(pkMatricula, data.dtoReport.PrePrintConfis.Periodo, True))
            Else
                relatorio.AddSourceToAvaliacaoGlobal(data.dtoReport.GetAvaliacaoGlobal(pkMatricula, data.dtoReport.PrePrintConfis.MomentoIntercalar.Id, False))
            End If
        End If

        ' Pages accumulate until Finish publishes them together.
        Me.AddPage(relatorio, data.dtoReport.PrePrintConfis.Formato, False)
        sourceToReport.Dispose()
    End Sub
    ''' <summary>
    ''' Publishes all accumulated pages under the short report name into _pdf.
    ''' </summary>
    Private Sub Finish(ByVal data As MyDTO)
        Me._pdf = Me.PublishWithFileName(Me._send, data.dtoReport.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub

    ''' <summary>
    ''' Prints one enrolment for communications. Pages and _pdf are cleared first so nothing from an
    ''' earlier call is published again. If the interim check fails, no page is added, Finish is not
    ''' called and PDF returns Nothing.
    ''' </summary>
    Public Sub PrintComunicacoes(ByVal send As Boolean, ByVal idMatricula As Integer, ByVal idAluno As Integer, ByVal idTurma As Integer, ByVal dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        Me.ClearPages()
        Me._pdf = Nothing
        Me._send = send
        Me._mysession = dtoR.MySession
        _showWarning = False
        HideWarningMessage()
        ' Without preset options, domains and domain marks are hidden and the options of this
        ' call's dtoR are used.
        If (options Is Nothing) Then
            ' These flags are set on the caller's own options object.
            dtoR.PrePrintConfis.MostraDominio = False
            dtoR.PrePrintConfis.MostraNotaDoDominio = False
        End If
        ' Preset options take precedence over the caller's.
        Dim opcoes As PrePrintDTO = If(options, dtoR.PrePrintConfis)


        ' Wraps the caller's DTOReport object itself, so the next assignment also sets
        ' PrePrintConfis on dtoR.
        Dim data As New MyDTO(dtoR)
        data.dtoReport.PrePrintConfis = opcoes
        ' The title follows the year of idTurma, not of the session's class.
        data.TituloDocente = Global.InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(idTurma).Fk_Ano)

        ' Same interim requirement as Print, checked against idTurma.
        If (InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(opcoes.Periodo, idTurma) OrElse (opcoes.MomentoIntercalar IsNot Nothing)) Then
            ImprimeMapa(idAluno, idMatricula, idTurma, data)
            Me.Finish(data)
        End If
    End Sub

    ''' <summary>
    ''' Holds the teacher title next to a DTOReport; the parameterless constructor creates a new
    ''' DTOReport, while the other wraps the one passed in.
    ''' </summary>
    Public Class MyDTO
        Public Property TituloDocente() As String
        Public Property dtoReport() As DTOReport
        Public Sub New()
            dtoReport = New DTOReport
        End Sub
        Public Sub New(ByVal dto As DTOReport)
            dtoReport = dto
        End Sub
    End Class

End Class
