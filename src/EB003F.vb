' Builds the final descriptive synthesis report, one page per student enrolment, and publishes the
' pages as one document. A click checks that a class is selected and opens the PrePrint dialog.
' The dialog's callback, Generate, runs ImprimeTurma or Imprime on an ASyncTask with Finish as the
' second delegate. The email path skips the check and the dialog and runs Imprime with preset or
' default options. Every path adds pages through ImprimeMapa and ends in Finish, which stores the
' published bytes that the PDF property returns.
Imports Gizmox.WebGUI.Forms
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.Inovar
Imports InovarMais.Core
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing

Public Class EB003F
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' _send is forwarded to PublishWithFileName in Finish; _pdf holds what that call returns and
    ''' stays Nothing until Finish has run.
    ''' </summary>
    Private _send As Boolean = True, _pdf As Byte()
    Public ReadOnly Property PDF() As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property
    ''' <summary>
    ''' When True, Print offers the global-assessment and domain-mark options and ImprimeMapa passes
    ''' True to EB003.Listar; it can be switched off through ComParametros before printing.
    ''' </summary>
    Private _comParametros As Boolean = True
    Public Sub New()
        MyBase.New()
        ' The short name comes from Me.ToString and the code; NomeReduzidoRelatorio calls the same
        ' helper again with this ButtonText.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB003F")
        ButtonToolTip = "Síntese Descritiva Final"
        Me.SetActionToPrintClick(AddressOf Print)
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
    ''' <summary>
    ''' Sets whether Finish sends the result, then runs the same flow as a button click.
    ''' </summary>
    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub
    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property ComParametros() As Boolean
        Set(ByVal value As Boolean)
            Me._comParametros = value
        End Set
    End Property
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.EnsinoBasico3Ciclo_CursoDeAdultos}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded value starts at False, so the dictionary holds a key for each; only
    ''' class, student and school year are then marked required.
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
    ''' Preset options, read only on the email path of Print; when none were set, that path builds
    ''' defaults with domains and domain marks hidden.
    ''' </summary>
    Dim options As PrePrintDTO
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub
    ''' <summary>
    ''' True for interactive printing; the email path sets it False, so ImprimeTurma and Imprime
    ''' call HideWarningMessage after their loop.
    ''' </summary>
    Dim _showWarning As Boolean
    Private Overloads Sub Print()
        _showWarning = True
        Dim [get] = SessionHelper.GetFromSession
        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False
            If (options Is Nothing) Then
                SetPreConfigs(New PrePrintDTO With {
                      .MostraDominio = False,
                      .MostraNotaDoDominio = False})
            End If
            Dim data As New MyDTO With {.PrePrintConfis = options}

            Dim tarefa As New ASyncTask(300)
            tarefa.Run(Sub() Imprime(data), Sub() Finish(data))
            Return
        End If

        ' A zero class key means no class is selected, so the dialog is never opened.
        If [get].Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If


        ' With _comParametros False the dialog gets these four options; with True, two more are
        ' appended.
        Dim coll As List(Of PrePrint.Opcao) = {PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.ImpressaoContinua,
                                                    PrePrint.Opcao.Alinea}.ToList
        If Me._comParametros Then
            coll.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
            coll.Add(PrePrint.Opcao.DominiosNotas)
        End If
        ' Generate is handed to the dialog as its callback and receives the chosen options.
        PrePrint.Open(AddressOf Generate, coll.ToArray())
        Return
    End Sub
    Private Sub Generate(ByVal data As PrePrintDTO)
        Dim MDTO As New MyDTO With {.PrePrintConfis = data}

        Dim titulo = Global.InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(New DALENSINOBASICO.Turma(CObj(MDTO.MySession.Report.FK_Turma)).Fk_Ano)
        MDTO.TituloDocente = titulo


        Dim tarefa As New ASyncTask(300)
        tarefa.Run(If(MDTO.PrePrintConfis.TodosAlunos, Sub() ImprimeTurma(MDTO), Sub() Imprime(MDTO)), Sub() Finish(MDTO))
    End Sub
    ''' <summary>
    ''' Adds one page per student of the session's class, ordered by NomeAluno, using each student's
    ''' enrolment key.
    ''' </summary>
    Private Sub ImprimeTurma(ByVal data As MyDTO)
        For Each aluno In (From x In New TurmaServiceNovoLayout().DaListaAlunosTurma(data.MySession.Report.FK_Turma, False)
                           Order By x.NomeAluno)
            ImprimeMapa(aluno.PK_Aluno, aluno.FK_Matricula, data.MySession.Report.FK_Turma, data)
        Next
        If Not _showWarning Then HideWarningMessage()
    End Sub
    ''' <summary>
    ''' Treats Matriculas as enrolment key to student key and first writes the selected pair into
    ''' it, so an entry with the same enrolment key is replaced, not duplicated.
    ''' </summary>
    Private Sub Imprime(ByVal data As MyDTO)
        Dim listMatriculas = data.MySession.Report.Matriculas
        listMatriculas(data.MySession.Report.FK_Matricula) = data.MySession.Report.FK_Aluno
        For Each kvp In listMatriculas
            ' Pairs with either key 0 are skipped; e.g. a written pair with FK_Matricula 0 and
            ' FK_Aluno 0 is not printed, while an entry 12 to 5 is.
            If (Not (0).IsIn(kvp.Value, kvp.Key)) Then
                ImprimeMapa(kvp.Value, kvp.Key, data.MySession.Report.FK_Turma, data)
            End If
        Next
        If Not _showWarning Then HideWarningMessage()
    End Sub
    ''' <summary>
    ''' Adds one page for an enrolment. The progression text starts as the enrolment's mention. In
    ''' the 4th, 6th and 9th years it is replaced by the linked enrolment assessment. On Angola it
    ''' is finally replaced by the averbamento description, so Angola wins when both apply.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal pkAluno As Integer, ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal data As MyDTO)
        Dim nivelEnsinoDaTurma = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)
        Dim utils As New Global.InovarServices.GLOBAL_.UtilService

        Dim servicoTurma = New InovarServices.EnsinoBasico.TurmaService()
        Dim transita = New MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)

        'The case of a child be retained
        If New DALENSINOBASICO.Turma(pkTurma).Fk_Ano.IsIn(TurmaEnsinoBasico.AnosCurso1Ciclo._4Ano, TurmaEnsinoBasico.AnosCurso2Ciclo._6Ano, TurmaEnsinoBasico.AnosCurso3Ciclo._9Ano) Then
            Dim status = DALENSINOBASICO.DB.Select().From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of AvaliacaoMatriculaTurma)()
            ' A missing row or a zero assessment key keeps the mention from the enrolment service.
            If (status IsNot Nothing) AndAlso (status.Fk_AvaliacaoMatricula <> 0) Then
                transita = New DALENSINOBASICO.AvaliacaoMatricula(status.Fk_AvaliacaoMatricula).Avaliacao
            End If
        End If
        If Culture.GetCountry = Culture.Country.Angola Then
            transita = New Global.InovarServices.Angola.CalculoDeAverbamentosAngola().
                        GetAverbamento(pkMatricula, pkTurma, data.PrePrintConfis.Periodo, Angola.AverbAngola.AverbamentoAposavaliacao).
                        GetDescription
        End If

        Dim calculaAulasPelosSumarios As Boolean = data.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        Dim eqp = (New ProfessorService).DaEquipaPedagogicaSinteses(pkMatricula, data.PrePrintConfis.Periodo)

        Dim sourceToReport = New Global.InovarServices.EnsinoBasico.Impressao.EB003().Listar(pkMatricula, data.PrePrintConfis.Periodo, pkTurma, calculaAulasPelosSumarios, _comParametros, True, Culture.GetCountry() = Culture.Country.Angola, True, data.PrePrintConfis.Alineas)
        Dim Aluno = New IdentAluno(pkAluno)
        Dim alinea As String = ""
        ' The Alinea text comes from the first row only; with no rows it stays empty.
        If sourceToReport.Rows.Count > 0 Then
            alinea = DataRows.Try(sourceToReport.Rows(0), "Alinea")
        End If
        ' Progression is shown only for period 3, and continuous printing turns off one subject
        ' per page.
        Dim relatorio As New Relatorios.Alunos.EB003(New Relatorios.Alunos.EB003.Construtor With {
                                                    .IDRelatorio = NomeReduzidoRelatorio,
                                                    .CicloEnsino = nivelEnsinoDaTurma,
                                                    .AnoLetivo = data.MySession.AnoLectivo.Texto,
                                                    .Periodo = data.PrePrintConfis.Periodo.ToStringPeriodo(),
                                                    .NomeAluno = Aluno.Nome,
                                                    .Ano = servicoTurma.DaNomeAnoTurma(pkTurma),
                                                    .Turma = servicoTurma.DaDesignacaoTurma(pkTurma),
                                                    .Alineas = alinea,
                                                    .MedidasApoio = eqp.MedidasApoio,
                                                    .ApreciacaoGlobal = eqp.ApreciacaoGlobal,
                                                    .TituloDocente = data.TituloDocente,
                                                    .Transita = transita},
                                                 New Relatorios.Alunos.EB003.Configuracao With {
                                                    .MostraTransita = data.PrePrintConfis.Periodo = 3,
                                                    .MostraNotaDominio = data.PrePrintConfis.MostraNotaDoDominio,
                                                    .MostraDominio = data.PrePrintConfis.MostraDominio,
                                                    .MostraAvaliacaoGlobal = data.PrePrintConfis.ComAvaliacoesGlobais,
                                                    .DisciplinaNaMesmaPagina = Not data.PrePrintConfis.ImpressaoContinua})
        relatorio.AddSource(sourceToReport)
        ' Global assessments for the selected period are attached only when that option was
        ' chosen.
        If data.PrePrintConfis.ComAvaliacoesGlobais Then relatorio.AddSourceToAvaliacaoGlobal(data.GetAvaliacaoGlobal(pkMatricula, data.PrePrintConfis.Periodo, False))
        ' Pages accumulate on the button until Finish publishes them together.
        Me.AddPage(relatorio, data.PrePrintConfis.Formato, False)
        sourceToReport.Dispose()
    End Sub
    ''' <summary>
    ''' Publishes every page added so far under the short report name; the result becomes the PDF
    ''' property value.
    ''' </summary>
    Private Sub Finish(ByVal data As MyDTO)
        Me._pdf = Me.PublishWithFileName(Me._send, data.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub
    ''' <summary>
    ''' Extends DTOReport, which supplies MySession and the print options, with the teacher title
    ''' used on each page.
    ''' </summary>
    Public Class MyDTO
        Inherits DTOReport

        Public Property TituloDocente() As String
        Public Sub New()
            MyBase.New()
        End Sub
    End Class
End Class
