' Builds the per-student assessment record report for the PRE teaching level and publishes it as a
' PDF. AO_28 is the period-based version. AO_28F is the final version: it fixes the period at 3
' and offers fewer print options. A button click runs the private Print, which checks the session
' and either prints straight away on the email path or opens PrePrint with Imprime as its
' callback. Imprime then prints either one student through ImprimeMapa or every student of the
' class through an ASyncTask, and finally calls Publish, which stores the bytes in PDF.
Imports ApplicationUtils
Imports InovarMais.Reporting
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico.Impressao

''' <summary>
''' Final variant: it reuses all of AO_28's printing and changes only its label, tooltip and the
''' _isFinal flag.
''' </summary>
Public Class AO_28F
    Inherits AO_28

    Public Sub New()
        ' The base constructor must run first, because it registers Print as the click action and
        ' sets defaults. The next lines then overwrite the text, extend the tooltip to "Registo de
        ' avaliação final" and switch _isFinal on.
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO28F")
        ButtonToolTip &= " final"
        _isFinal = True
    End Sub
End Class

Public Class AO_28
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Publish receives this flag. Print(send) sets it for one run, and Imprime or SendReport put
    ''' it back to True after publishing, so any later click sends again by default.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the most recent Publish. It is Nothing until a print has
    ''' completed.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' True only in AO_28F. It forces period 3, drops the Periodo and parameter choices from
    ''' PrePrint, and is passed to AO28.Listar and to the AN28 report.
    ''' </summary>
    Protected _isFinal As Boolean
    ''' <summary>
    ''' Only read when the button is not final. False removes the ComAvaliacoesGlobais and
    ''' DominiosNotas choices and turns off the parameters flag given to Listar.
    ''' </summary>
    Private _comParametros As Boolean = True

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO28")
        ButtonToolTip = "Registo de avaliação"
        _isFinal = False
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' This string is also used as the report identifier (IDRelatorio) for every page built
            ' in ImprimeMapa.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Interface entry point. It stores the send flag for this one run and then goes through the
    ''' same path as a button click.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    <System.ComponentModel.Browsable(False)>
    Public WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    Public ReadOnly Property NiveisEnsino As Global.InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the PRE level is reported, so the button is offered for that level alone.
            Return New Global.InovarServices.EnsinoBasico.NivelEnsino() {Global.InovarServices.EnsinoBasico.NivelEnsino.PRE}
        End Get
    End Property

    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is first set to False, so callers can index any member
            ' of the enum. Only Turma, Aluno and AnoLectivo are then marked as required.
            Dim ReturnData As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each t As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ReturnData(t) = False
            Next

            ReturnData(ReportDataNeeded.Turma) = True
            ReturnData(ReportDataNeeded.Aluno) = True
            ReturnData(ReportDataNeeded.AnoLectivo) = True

            Return ReturnData
        End Get
    End Property

    ''' <summary>
    ''' Only read on the email path. The interactive path receives its options from PrePrint
    ''' instead.
    ''' </summary>
    Private options As PrePrintDTO
    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private _showWarning As Boolean

    Private Sub Print()
        ' _showWarning stays True for an interactive click. The email path clears it so that no
        ' dialogs or missing-student warnings appear.
        _showWarning = True
        Dim sessao = SessionHelper.GetFromSession()

        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False

            ' When no preset was supplied, the email path prints without domains, domain grades or
            ' all class subjects.
            If options Is Nothing Then
                SetPreConfigs(New PrePrintDTO With {.MostraDominio = False, .MostraNotaDoDominio = False, .TodasDisciplinasDaTurma = False})
            End If

            ' The email path skips both the class check and the PrePrint dialog below.
            Imprime(options)
            Exit Sub
        End If

        ' A FK_Turma of 0 means no class has been chosen, so printing stops with a warning.
        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' These choices are always offered, whether the button is final or not.
        Dim opcoes As List(Of PrePrint.Opcao) = {PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodasDisciplinas, PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.Alinea}.ToList

        If Not _isFinal Then
            ' Only the non-final report lets the user pick a period. The final one always uses 3.
            opcoes.Add(PrePrint.Opcao.Periodo)
            If _comParametros Then
                opcoes.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
                opcoes.Add(PrePrint.Opcao.DominiosNotas)
            End If

        End If

        PrePrint.Open(AddressOf Imprime, opcoes.ToArray)
    End Sub

    ''' <summary>
    ''' Callback from PrePrint, or a direct call on the email path. It builds the pages and then
    ''' publishes them.
    ''' </summary>
    Private Sub Imprime(ByVal options As PrePrintDTO)
        Dim sessao = SessionHelper.GetFromSession()
        Dim periodo As Integer

        If _isFinal Then
            periodo = 3
        Else
            periodo = options.Periodo
        End If

        If options.TodosAlunos Then

            Dim dtoReport As New DTOReport

            ' Both lambdas are passed to the task: the first adds every student's pages and the
            ' second publishes. Exit Sub therefore skips the synchronous Publish at the end of
            ' this method.
            Dim task = New ASyncTask(300, "", Nothing)
            task.Run(
                Sub()
                    PrintMassiveData(sessao.Report.FK_Turma, options, dtoReport)
                End Sub, Sub()
                             SendReport(options)
                         End Sub)
            Exit Sub

        Else
            ' IsIn returns True when either the student key or the enrolment key is 0, so no
            ' single-student page can be built.
            If UiExtensions.IsIn(0, sessao.Report.FK_Aluno, sessao.Report.FK_Matricula) Then
                If _showWarning Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                End If
                Exit Sub
            End If
            ImprimeMapa(sessao.Report.FK_Aluno, sessao.Report.FK_Matricula, sessao.Report.FK_Turma,
                        options.Formato, periodo,
                        options.MostraNotaDoDominio, options.MostraDominio,
                        options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, New DTOReport)
            ' On the email path (_showWarning False), any warning message still on screen is
            ' hidden.
            If Not _showWarning Then
                HideWarningMessage()
            End If

        End If

        ' Single-student path: publish the page just added, then restore the default send flag.
        _pdf = Publish(_send, options)
        _send = True
    End Sub


    ''' <summary>
    ''' Adds one page per student in the class, in NomeAluno order. The same DTOReport is shared
    ''' across all of them. The period is resolved exactly as in Imprime.
    ''' </summary>
    Private Sub PrintMassiveData(ByVal idTurma As Integer, options As PrePrintDTO, dto As DTOReport)
        Dim periodo As Integer

        If _isFinal Then
            periodo = 3
        Else
            periodo = options.Periodo
        End If

        For Each aluno In New Global.InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaListaAlunosTurma(idTurma, False).OrderBy(Function(x) x.NomeAluno)
            ImprimeMapa(aluno.PK_Aluno, aluno.FK_Matricula, idTurma,
                        options.Formato, periodo,
                        options.MostraNotaDoDominio, options.MostraDominio,
                        options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, dto)
        Next

    End Sub

    Private Sub SendReport(options As PrePrintDTO)
        _pdf = Publish(_send, options)
        _send = True
    End Sub


    ''' <summary>
    ''' Collects the student's data, sets up an AN28 report with the chosen display flags, and
    ''' appends it as a page. Publishing happens later, in the caller.
    ''' </summary>
    Private Sub ImprimeMapa(ByVal pkAluno As Integer, ByVal pkMatricula As Integer, ByVal pkTurma As Integer, ByVal tipo As InovarMais.Core.Shared.DownloadContentType,
                            periodo As Integer, dominiosComNotas As Boolean, mostraDominio As Boolean, mostraTodasDisciplinas As Boolean, mostraAvaliacoesGlobais As Boolean, impressaoContinua As Boolean,
                            comAlineas As Boolean, dtoReport As DTOReport)

        'Buscar
        Dim NivelEnsino As String = New Global.InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)
        Dim utilService As New Global.InovarServices.GLOBAL_.UtilService
        Dim turmaService As New Global.InovarServices.EnsinoBasico.TurmaService
        Dim mencao As String = New Global.InovarServices.EnsinoBasico.MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)
        Dim isTimor = Global.InovarServices.Culture.GetCountry = Global.InovarServices.Culture.Country.ND
        Dim turma As New Global.InovarDal.DALENSINOBASICO.Turma(pkTurma)

        ' For class years 14, 15 and 16, the mention from the enrolment record replaces the listed
        ' one. This happens only when a linked AvaliacaoMatricula row exists and its key is not 0.
        If UiExtensions.IsIn(turma.Fk_Ano, 14, 15, 16) Then
            Dim avMat = Global.InovarDal.DALENSINOBASICO.DB.[Select]().From(Global.InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).
                Where(Global.InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(Global.InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of Global.InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()
            If avMat IsNot Nothing AndAlso avMat.Fk_AvaliacaoMatricula <> 0 Then
                mencao = New Global.InovarDal.DALENSINOBASICO.AvaliacaoMatricula(avMat.Fk_AvaliacaoMatricula).Avaliacao
            End If
        End If

        ' Runs last, so in this case the averbamento description overrides both earlier values of
        ' mencao.
        If isTimor Then
            mencao = New Global.InovarServices.Angola.CalculoDeAverbamentosAngola().GetAverbamento(pkMatricula, pkTurma, periodo, Global.InovarServices.Angola.AverbAngola.Num).GetDescription
        End If

        Dim calculaAutomaticamente = dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)

        Dim sintese = New Global.InovarServices.EnsinoBasico.ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)
        ' The parameters flag is True only when the button is not final and _comParametros is set.
        ' For AO_28F it is always False.
        Dim vDadosAvaliacao As Data.DataTable = New Global.InovarServices.EnsinoBasico.Impressao.AO28().Listar(pkMatricula, periodo, pkTurma, calculaAutomaticamente, Not _isFinal AndAlso _comParametros, mostraTodasDisciplinas, isTimor, _isFinal, comAlineas)
        Dim identAluno = New Global.InovarDal.DALIDENT.IdentAluno(pkAluno)
        Dim alinea = ""
        ' The alinea text is taken from the first returned row. With no rows it stays an empty
        ' string.
        If vDadosAvaliacao.Rows.Count > 0 Then
            alinea = vDadosAvaliacao.Rows(0).Try("Alinea")
        End If

        Dim constructor = New Global.Relatorios.Alunos.AN28.Construtor With {
                .IDRelatorio = Me.NomeReduzidoRelatorio(),
                .CicloEnsino = NivelEnsino,
                .AnoLetivo = dtoReport.MySession.AnoLectivo.Texto,
                .Periodo = periodo.ToStringPeriodo(False),
                .NomeAluno = utilService.ReduzNomeEColocaPriLetraMaiuscula(identAluno.Nome),
                .Ano = turmaService.DaNomeAnoTurma(pkTurma),
                .Turma = turmaService.DaDesignacaoTurma(pkTurma),
                .Alineas = alinea,
                .MedidasApoio = sintese.MedidasApoio,
                .ApreciacaoGlobal = sintese.ApreciacaoGlobal,
                .TituloDocente = Global.InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(turma.Fk_Ano),
                .Transita = mencao,
                .NomeColunaCPECE = If(UiExtensions.IsIn(turma.Fk_Ano, 74, 77, 80), "CE", "CPE"),
                .Legenda = ""
        }

        Dim report = New Global.Relatorios.Alunos.AN28(constructor, New Global.Relatorios.Alunos.AN28.Configuracao With {
                                                        .MostraTransita = periodo = 3,
                                                        .MostraNotaDominio = dominiosComNotas,
                                                        .MostraDominio = mostraDominio,
                                                        .MostraAvaliacaoGlobal = mostraAvaliacoesGlobais,
                                                        .DisciplinaNaMesmaPagina = Not impressaoContinua
                                                       }, _isFinal)

        report.AddSource(vDadosAvaliacao)
        ' The global assessment source is added only when that option was chosen. Otherwise the
        ' report receives only vDadosAvaliacao.
        If mostraAvaliacoesGlobais Then
            report.AddSourceToAvaliacaoGlobal(dtoReport.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        End If
        Me.AddPage(report, tipo, False)

        vDadosAvaliacao.Dispose()
    End Sub

End Class
