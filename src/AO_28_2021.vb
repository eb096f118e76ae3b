' Builds the secondary-level assessment record report (AO28) for one student or for every student
' of the selected class, and exposes the resulting bytes through PDF. Print(send) stores the send
' flag. The private Print then either goes straight to Imprime, when the report is triggered from
' e-mail communications, or opens the pre-print dialog, which calls Imprime back with the chosen
' options. Imprime fixes the period, then either runs PrintMassiveData in a background task and
' publishes when it completes, or renders and publishes a single page at once. The two ImprimeMapa
' methods gather the same student data but build different report layouts, so _isFinal,
' _comParametros and _is3Trimestre must be set before they run.
Imports System.ComponentModel
Imports Relatorios.Alunos
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data

Public Class AO_28_2021
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Tells Publish whether to send the report. Print(send) overwrites it before every run, and
    ''' the button click always passes True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the last Publish call. It is Nothing until the first publish,
    ''' and in all-students mode it is only filled once the background task's completion callback
    ''' has run.
    ''' </summary>
    Private _pdf As Byte()
    ''' <summary>
    ''' When True, the period is forced to 3, the AO28F layout is used, and the dialog leaves out
    ''' the period and parameter options. It is Protected so derived types can switch it.
    ''' </summary>
    Protected _isFinal As Boolean
    ''' <summary>
    ''' Set by Imprime from the resolved period and read later by both ImprimeMapa methods, so it
    ''' must be assigned before any page is rendered.
    ''' </summary>
    Private _is3Trimestre As Boolean = False

    Public Sub New()
        ' The button caption comes from the helper, which combines this type's name with the short
        ' code "AO28".
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO28")
        ButtonToolTip = "Registo de avaliação"
        _isFinal = False

        ' A click always prints with sending enabled.
        SetActionToPrintClick(Sub() Print(True))
    End Sub

#Region "Implements IAmReportButton"

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' ButtonText was already produced by the same helper in the constructor, and the
            ' result is stamped as the report identifier on every page.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        ' The flag is stored first because Publish reads it later, possibly inside the
        ' asynchronous completion callback.
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' With the default True and a non-final report, the dialog offers global assessments and
    ''' domain grades, and Listar2021 receives True for its parameter flag.
    ''' </summary>
    Private _comParametros As Boolean = True
    <Browsable(False)>
    Public WriteOnly Property ComParametros() As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim ret As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every enum value starts as False so the dictionary holds a key for each one. Only
            ' class, student and school year are then switched on.
            For Each dado As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                ret(dado) = False
            Next

            ret(ReportDataNeeded.Turma) = True
            ret(ReportDataNeeded.Aluno) = True
            ret(ReportDataNeeded.AnoLectivo) = True

            Return ret
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Preset through SetPreConfigs and used only on the e-mail path. The dialog path passes its
    ''' own DTO to Imprime instead.
    ''' </summary>
    Private options As PrePrintDTO

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    ''' <summary>
    ''' Reset to True on each Print. It is False only on the e-mail path, where it suppresses the
    ''' missing-student warning and makes Imprime call HideWarningMessage.
    ''' </summary>
    Dim _showWarning As Boolean

    Private Sub Print()
        _showWarning = True
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()

        ' The e-mail path skips both the class check and the dialog. When nothing was preset, it
        ' creates options with domains, domain grades and all class subjects turned off.
        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False
            If options Is Nothing Then
                SetPreConfigs(New PrePrintDTO With {.MostraDominio = False, .MostraNotaDoDominio = False, .TodasDisciplinasDaTurma = False})
            End If
            Imprime(options)
            Exit Sub
        End If

        ' A class key of 0 means no class is selected, so the run stops with a warning before the
        ' dialog opens.
        If sessao.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' These choices are always offered. Period and the parameter options below are added only
        ' for non-final reports.
        Dim opcoes As New List(Of PrePrint.Opcao) From {
                PrePrint.Opcao.TodosAlunos,
                PrePrint.Opcao.PDF_DOC, PrePrint.Opcao.TodasDisciplinas,
                PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.Alinea}
        If Not _isFinal Then
            opcoes.Add(PrePrint.Opcao.Periodo)
            If _comParametros Then
                opcoes.Add(PrePrint.Opcao.ComAvaliacoesGlobais)
                opcoes.Add(PrePrint.Opcao.DominiosNotas)
            End If
        End If
        ' The dialog passes the user's selections to Imprime.
        PrePrint.Open(AddressOf Imprime, opcoes.ToArray())
    End Sub

    Private Sub Imprime(options As PrePrintDTO)
        Dim sessao As SessionHelper = SessionHelper.GetFromSession()
        ' A final report always uses period 3. Otherwise the chosen period is used: for example, 2
        ' gives _is3Trimestre False, and 3 gives True.
        Dim periodo As Integer = If(_isFinal, 3, options.Periodo)
        _is3Trimestre = periodo = 3
        ' In all-students mode, one DTOReport instance is shared by every student's page.
        ' Publishing happens in the completion callback, so _pdf is only set after all pages have
        ' been added.
        If options.TodosAlunos Then
            Dim dto As New DTOReport
            Dim tarefa As New ASyncTask(300, "", Nothing)
            tarefa.Run(Sub() Me.PrintMassiveData(sessao.Report.FK_Turma, options, dto), Sub() SendReport(options))
        Else
            ' If either the student key or the enrolment key is 0, no student is selected. The run
            ' stops, warning only when _showWarning allows it.
            If UiExtensions.IsIn(0, {sessao.Report.FK_Aluno, sessao.Report.FK_Matricula}) Then
                If _showWarning Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                End If
                Exit Sub
            End If
            If _isFinal Then
                ImprimeMapaAO28F_2021(sessao.Report.FK_Aluno, sessao.Report.FK_Matricula, sessao.Report.FK_Turma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, New DTOReport)
            Else
                ImprimeMapaAO28_2021(sessao.Report.FK_Aluno, sessao.Report.FK_Matricula, sessao.Report.FK_Turma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, New DTOReport)
            End If
            If _showWarning = False Then
                HideWarningMessage()
            End If
            ' The single-student path publishes synchronously, right after its one page.
            _pdf = Publish(_send, options)
        End If
    End Sub

    Private Sub PrintMassiveData(idTurma As Integer, options As PrePrintDTO, dto As DTOReport)
        ' Uses the same period rule as Imprime.
        Dim periodo As Integer = If(_isFinal, 3, options.Periodo)

        Dim alunosService As New InovarServices.EnsinoBasico.TurmaServiceNovoLayout
        Dim alunos As List(Of InovarServices.DALDTOs.DTOAlunoDaTurmaEDisciplina) = alunosService.DaListaAlunosTurma(idTurma, False)
        ' Students are processed in name order, so pages come out alphabetically. Each call adds
        ' one page through the shared dto.
        For Each aluno In alunos.OrderBy(Function(x) x.NomeAluno)
            If _isFinal Then
                ImprimeMapaAO28F_2021(aluno.PK_Aluno, aluno.FK_Matricula, idTurma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, dto)
            Else
                ImprimeMapaAO28_2021(aluno.PK_Aluno, aluno.FK_Matricula, idTurma, options.Formato, periodo, options.MostraNotaDoDominio, options.MostraDominio, options.TodasDisciplinasDaTurma, options.ComAvaliacoesGlobais, options.ImpressaoContinua, options.Alineas, dto)
            End If
        Next
    End Sub

    Private Sub SendReport(options As PrePrintDTO)
        _pdf = Publish(_send, options)
    End Sub

    Private Sub ImprimeMapaAO28_2021(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, periodo As Integer, dominiosComNotas As Boolean, mostraDominio As Boolean, mostraTodasDisciplinas As Boolean, mostraAvaliacoesGlobais As Boolean, impressaoContinua As Boolean, comAlineas As Boolean, dtoReport As DTOReport)
        ' Renders one student's non-final AO28 page. The final mention starts as the enrolment
        ' service's value and may be replaced twice below.
        Dim nivelEnsino As String = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)
        Dim utilService As New InovarServices.GLOBAL_.UtilService
        Dim turmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim avaliacaoFinal As String = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)
        Dim isAngola As Boolean = InovarServices.Culture.GetCountry() = InovarServices.Culture.Country.Angola
        Dim turma As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        ' Only when the class year key is 14, 15 or 16 is the mention taken from the linked
        ' enrolment assessment record.
        Dim ano11_12_13 As Boolean = turma.Fk_Ano.IsIn({14, 15, 16})
        If ano11_12_13 Then
            Dim avaliacaoMat As InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma = InovarDal.DALENSINOBASICO.DB.Select.From(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()
            ' ExecuteSingle yields Nothing when no link row exists, and a zero foreign key also
            ' means there is no record. In both cases the service value is kept.
            If avaliacaoMat IsNot Nothing Then
                If avaliacaoMat.Fk_AvaliacaoMatricula <> 0 Then
                    Dim avaliacao As New InovarDal.DALENSINOBASICO.AvaliacaoMatricula(avaliacaoMat.Fk_AvaliacaoMatricula)
                    avaliacaoFinal = avaliacao.Avaliacao
                End If
            End If
        End If

        ' On Angola installations the averbamento description replaces any earlier mention. The
        ' period number is cast straight into MomentoAverbamento, so it must match one of that
        ' enum's values.
        If isAngola Then
            avaliacaoFinal = New InovarServices.Angola.CalculoDeAverbamentosAngola().GetAverbamento(pkMatricula, pkTurma, CType(periodo, InovarServices.Angola.MomentoAverbamento), InovarServices.Angola.AverbAngola.CIF).GetDescription()
        End If

        Dim calculaAulaPeloSumario As Boolean = dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)
        Dim ano7_8_9 As Boolean = turma.Fk_Ano.IsIn({74, 77, 80})

        '*** Obter a equipa pedagógica
        Dim eq As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese = New InovarServices.EnsinoBasico.ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)

        ' The parameter flag is True only when the report is not final and _comParametros is set.
        ' Both _is3Trimestre and the year 7/8/9 check also shape the rows returned.
        Dim ds As DataTable = New InovarServices.EnsinoBasico.Impressao.AO28().Listar2021(pkMatricula, periodo, pkTurma, calculaAulaPeloSumario, Not _isFinal AndAlso _comParametros, mostraTodasDisciplinas, isAngola, _is3Trimestre, comAlineas, ano7_8_9)
        Dim identAluno As InovarDal.DALIDENT.IdentAluno = New InovarDal.DALIDENT.IdentAluno(pkAluno)
        Dim alinea As String = ""
        ' The alinea text is read from the first row only, and stays empty when the query returns
        ' no rows.
        If ds.Rows.Count > 0 Then
            alinea = ds.Rows(0).Try("Alinea")
        End If
        Dim legenda = "MAC – Média da Avaliação Continua; PP – Prova do Professor; PT - Prova Trimestral; MT – Média do Trimestre; MF - Média Final;"
        ' For year keys 74, 77 and 80, the legend drops PT and MF and uses MFD instead.
        If ano7_8_9 Then
            legenda = "MAC – Média da Avaliação Continua; PP – Prova do Professor; MT – Média do Trimestre; MFD - Média Final da Disciplina;"
        End If
        ' MostraTransita is True only for period 3. Not impressaoContinua makes each subject stay
        ' on one page, and the page receives the support measures and global appreciation from eq.
        Dim report As New AN28_2021(New AN28_2021.Construtor With {
                                    .IDRelatorio = Me.NomeReduzidoRelatorio,
                                    .CicloEnsino = nivelEnsino,
                                    .AnoLetivo = dtoReport.MySession.AnoLectivo.Texto,
                                    .Periodo = periodo.ToStringPeriodo(False),
                                    .NomeAluno = utilService.ReduzNomeEColocaPriLetraMaiuscula(identAluno.Nome),
                                    .Ano = turmaService.DaNomeAnoTurma(pkTurma),
                                    .Turma = turmaService.DaDesignacaoTurma(pkTurma),
                                    .Alineas = alinea,
                                    .MedidasApoio = eq.MedidasApoio,
                                    .ApreciacaoGlobal = eq.ApreciacaoGlobal,
                                    .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(turma.Fk_Ano),
                                    .Transita = avaliacaoFinal,
                                    .Legenda = legenda
                                },
                                    New AN28_2021.Configuracao With {.MostraTransita = periodo = 3, .MostraNotaDominio = dominiosComNotas, .MostraDominio = mostraDominio, .MostraAvaliacaoGlobal = mostraAvaliacoesGlobais, .DisciplinaNaMesmaPagina = Not impressaoContinua}, _is3Trimestre, ano7_8_9)
        report.AddSource(ds)

        ' Global assessments are loaded through the shared DTOReport only when that option was
        ' chosen.
        If mostraAvaliacoesGlobais Then
            report.AddSourceToAvaliacaoGlobal(dtoReport.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        End If

        ' The page is appended to this button's output and the table is then disposed. Nothing
        ' after AddPage may use ds.
        AddPage(report, tipo, False)
        ds.Dispose()
    End Sub

    ''' <summary>
    ''' Renders one student's final AO28F page. The final mention is resolved exactly as in
    ''' ImprimeMapaAO28_2021.
    ''' </summary>
    Private Sub ImprimeMapaAO28F_2021(pkAluno As Integer, pkMatricula As Integer, pkTurma As Integer, tipo As InovarMais.Core.Shared.DownloadContentType, periodo As Integer, dominiosComNotas As Boolean, mostraDominio As Boolean, mostraTodasDisciplinas As Boolean, mostraAvaliacoesGlobais As Boolean, impressaoContinua As Boolean, comAlineas As Boolean, dtoReport As DTOReport)
        Dim nivelEnsino As String = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().DaNivelEnsinoTurma(pkTurma)
        Dim utilService As New InovarServices.GLOBAL_.UtilService
        Dim turmaService As New InovarServices.EnsinoBasico.TurmaService
        Dim avaliacaoFinal As String = New InovarServices.EnsinoBasico.MatriculasNovoLayoutService().ListarMencaoByIdMatricula(pkMatricula, pkTurma)
        Dim isAngola As Boolean = InovarServices.Culture.GetCountry() = InovarServices.Culture.Country.Angola
        Dim turma As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
        Dim ano11_12_13 As Boolean = turma.Fk_Ano.IsIn({14, 15, 16})
        If ano11_12_13 Then
            Dim avaliacaoMat As InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma = InovarDal.DALENSINOBASICO.DB.Select.From(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Schema).Where(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of InovarDal.DALENSINOBASICO.AvaliacaoMatriculaTurma)()
            If avaliacaoMat IsNot Nothing Then
                If avaliacaoMat.Fk_AvaliacaoMatricula <> 0 Then
                    Dim avaliacao As New InovarDal.DALENSINOBASICO.AvaliacaoMatricula(avaliacaoMat.Fk_AvaliacaoMatricula)
                    avaliacaoFinal = avaliacao.Avaliacao
                End If
            End If
        End If

        If isAngola Then
            avaliacaoFinal = New InovarServices.Angola.CalculoDeAverbamentosAngola().GetAverbamento(pkMatricula, pkTurma, CType(periodo, InovarServices.Angola.MomentoAverbamento), InovarServices.Angola.AverbAngola.CIF).GetDescription()
        End If

        Dim calculaAulaPeloSumario As Boolean = dtoReport.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(pkTurma)

        '*** Obter a equipa pedagógica
        '*** Para o ano de 2020/2021, optou-se por não fazer constar
        '*** Medidas de Apoio nem Classificação Qualitativa, ainda que
        '*** seja mantido o Campo Alineas
        Dim eq As InovarDal.DALENSINOBASICO.EquipaPedagogicaSintese = New InovarServices.EnsinoBasico.ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, periodo)

        ' Imprime calls this method only when _isFinal is True, so the parameter flag here is
        ' always False. False is also passed where the non-final query takes _is3Trimestre, and no
        ' year 7/8/9 flag is passed.
        Dim ds As DataTable = New InovarServices.EnsinoBasico.Impressao.AO28().ListarF2021(pkMatricula, periodo, pkTurma, calculaAulaPeloSumario, Not _isFinal AndAlso _comParametros, mostraTodasDisciplinas, isAngola, False, comAlineas)
        Dim identAluno As InovarDal.DALIDENT.IdentAluno = New InovarDal.DALIDENT.IdentAluno(pkAluno)
        Dim alinea As String = ""
        If ds.Rows.Count > 0 Then
            alinea = ds.Rows(0).Try("Alinea")
        End If
        ' Extends the legend with the exam codes EXA and EXAR and the final mean MF.
        Dim legenda = "MAC – Média da Avaliação Continua; PP – Prova do Professor; MT – Média do Trimestre; MFD - Média Final da Disciplina; EXA - Classificação do Exame; EXAR - Classificação do Exame de Recurso; MF - Média Final;"
        Dim medidasApoio = String.Empty
        Dim apreciacaoGlobal = String.Empty
        Dim report As New AN28f_2021(New AN28f_2021.Construtor With {
                                      .IDRelatorio = Me.NomeReduzidoRelatorio,
                                      .CicloEnsino = nivelEnsino,
                                      .AnoLetivo = dtoReport.MySession.AnoLectivo.Texto,
                                      .Periodo = periodo.ToStringPeriodo(False),
                                      .NomeAluno = utilService.ReduzNomeEColocaPriLetraMaiuscula(identAluno.Nome),
                                      .Ano = turmaService.DaNomeAnoTurma(pkTurma),
                                      .Turma = turmaService.DaDesignacaoTurma(pkTurma),
                                      .Alineas = alinea,
                                      .MedidasApoio = medidasApoio,
                                      .ApreciacaoGlobal = apreciacaoGlobal,
                                      .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(turma.Fk_Ano),
                                      .Transita = avaliacaoFinal,
                                      .Legenda = legenda
                                  },
                                      New AN28f_2021.Configuracao With {.MostraTransita = _is3Trimestre, .MostraNotaDominio = dominiosComNotas, .MostraDominio = mostraDominio, .MostraAvaliacaoGlobal = mostraAvaliacoesGlobais, .DisciplinaNaMesmaPagina = Not impressaoContinua})
        report.AddSource(ds)

        ' Global assessments are added only when requested, using the final period.
        If mostraAvaliacoesGlobais Then
            report.AddSourceToAvaliacaoGlobal(dtoReport.GetAvaliacaoGlobal(pkMatricula, periodo, False))
        End If

        ' As in the non-final variant, the table is disposed only after the page has been added.
        AddPage(report, tipo, False)
        ds.Dispose()
    End Sub

End Class
