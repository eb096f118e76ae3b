' Produces the interim assessment record (AO14), with one report per student enrolment. A click
' goes through Print. Print either opens the options dialog or, when launched from the e-mail
' communications flow, prints straight away with preset or default options and warnings
' suppressed. Both routes end in Imprime, which refuses to print when the period has no interim
' date for the class, picks the enrolments, calls ImprimeMapa for each and lets Finish publish
' every page at once. PrintComunicacoes prints a single enrolment using the session carried in a
' DTOReport. _mysession, _showWarning, _send and options are shared state that an entry point sets
' before the helpers read them.
Imports InovarServices.EnsinoBasico
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarServices
Imports InovarServices.GLOBAL_
Imports InovarServices.DALDTOs
Imports InovarMais.Enums
Imports EnsinoBasico.Resources
Imports InovarServices.EnsinoBasico.Impressao
Imports System.Linq
Imports System.ComponentModel
Imports Relatorios.Alunos.AN14
Imports InovarMais.Core.Extensions.Data
Imports EnsinoBasico.PreImpressao_NumeroAluno
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports Gizmox.WebGUI.Forms

''' <summary>
''' Mapas de Avaliação Intercalar EB
''' </summary>
Public Class AO_14
    Inherits ButtonTelerik
    Implements IAmReportButton, IAmReportComunicacoes

    ''' <summary>
    ''' Set by Print from the current session or by PrintComunicacoes from the DTO; Imprime reads
    ''' the class and the student selection from it.
    ''' </summary>
    Private _mysession As SessionHelper
    Private _myapp As ApplicationHelper
    Private _send As Boolean = True
    Private _pdf As Byte()
    ''' <summary>
    ''' Forwarded to the EB056 data query for every student, and settable only from code through
    ''' ComParametros.
    ''' </summary>
    Private _comParametros As Boolean = True
    ''' <summary>
    ''' True for interactive prints and False on the e-mail and communications paths, where warnings
    ''' are not shown and the warning message is hidden before publishing.
    ''' </summary>
    Private _showWarning As Boolean

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "AO14")
        ButtonToolTip = "Registo de Avaliação (Avaliações Intercalares)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "Comuns a Todos os Relatórios"
    Private options As PrePrintDTO

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' The flag stays set after this call, so later publishes also use it until it is set again.
    ''' </summary>
    Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    ''' <summary>
    ''' Hidden from the designer's property grid, and it has no getter.
    ''' </summary>
    <Browsable(False)> _
    WriteOnly Property ComParametros As Boolean
        Set(value As Boolean)
            _comParametros = value
        End Set
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.SecundarioRegime}
        End Get
    End Property

    Public ReadOnly Property NeededData() As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim L As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each n As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                L(n) = Nothing
            Next

            ' Only class, school year, student and student list are flagged as needed; every other
            ' entry is Nothing, which means False.
            L(ReportDataNeeded.Turma) = True
            L(ReportDataNeeded.AnoLectivo) = True
            L(ReportDataNeeded.Aluno) = True
            L(ReportDataNeeded.Alunos) = True
            Return L
        End Get
    End Property

#End Region

#Region "Preview"

    Public Sub SetPreConfigs(options As PrePrintDTO)
        Me.options = options
    End Sub

    Private Sub Print()
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        _showWarning = True
        _mysession = SessionHelper.GetFromSession
        _myapp = ApplicationHelper.GetFromApplication

        ' No dialog is shown in the e-mail flow: any preset options are used as they are.
        If ReportingHelper.From_Comunicacoes_Email Then
            _showWarning = False

            If options Is Nothing Then
                SetPreConfigs(New PrePrintDTO() With {.TodosAlunos = False})
            End If

            Imprime(options)
        ElseIf _mysession.Report.FK_Turma = 0 AndAlso
            _mysession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
        Else
            OpenOptions()
        End If
    End Sub

    ''' <summary>
    ''' Overridable so a derived button can offer a different set of dialog options; the chosen
    ''' values reach Imprime as a PrePrintDTO.
    ''' </summary>
    Overridable Sub OpenOptions()
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.Periodo, PrePrint.Opcao.TodosAlunos, PrePrint.Opcao.PDF_DOC,
                      PrePrint.Opcao.DominiosNotas, PrePrint.Opcao.ImpressaoContinua, PrePrint.Opcao.NumeroAluno)
    End Sub

#End Region

#Region "Funções Auxiliares"

    ''' <summary>
    ''' Returns False when the chosen period has no interim date for the class, and callers then
    ''' skip both printing and publishing; the warning appears only on interactive runs.
    ''' </summary>
    Private Function CheckTemDataIntercalar(idTurma As Integer, options As PrePrintDTO) As Boolean
        If Not InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(options.Periodo, idTurma) Then
            If _showWarning Then _
                MyMsg.W("Não é possível imprimir este relatório porque a data intercalar do " +
                        Lang.Periodo.ToLower + " não está definida.")
            Return False
        End If

        Return True
    End Function

    Sub Imprime(options As PrePrintDTO)
        ' The wait cursor is reset at the end, and also on the early exit when no student is
        ' selected.
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.WaitCursor

        ' Only the single selected class is used here; the Turmas list that Print accepts is not
        ' read.
        Dim idTurma = _mysession.Report.FK_Turma
        If CheckTemDataIntercalar(idTurma, options) Then
            ' Both values are read once per run and passed to every ImprimeMapa call.
            Dim calculaAulasPelosSumarios As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(idTurma)
            Dim anoLetivoTexto As String = _mysession.AnoLectivo.Texto

            If (options.TodosAlunos) Then
                ' Whole-class mode takes the class's enrolments filtered by the listed code values
                ' and orders them by student name, which becomes the page order.
                Dim listaAlunosDaTurma = (New TurmaServiceNovoLayout).DaListaAlunosTurma(idTurma, {1, 6, 8}) _
                    .OrderBy(Function(x) x.NomeAluno)

                For Each aluno In listaAlunosDaTurma
                    ImprimeMapa(aluno.FK_Matricula, idTurma, options.Periodo, options.Formato,
                                options.MostraNotaDoDominio, options.MostraDominio,
                              options.ImpressaoContinua, options.NumeroAluno, calculaAulasPelosSumarios, anoLetivoTexto)
                Next

            ElseIf (_mysession.Report.Matriculas.Count) > 0 Then
                ' Otherwise each selected enrolment id, the dictionary key, gets its own report.
                For Each alunos In _mysession.Report.Matriculas
                    ImprimeMapa(alunos.Key, idTurma, options.Periodo, options.Formato, options.MostraNotaDoDominio,
                                options.MostraDominio, options.ImpressaoContinua, options.NumeroAluno,
                                calculaAulasPelosSumarios, anoLetivoTexto)
                Next
            Else
                ' When warnings are suppressed and nothing is selected, the method does not exit,
                ' and Finish publishes with no pages added by this run.
                If _showWarning Then
                    MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                    Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
                    Exit Sub
                End If
            End If

            ' Publishing happens once after all students, so every student's report ends up in the
            ' same output.
            Finish(options)
        End If
        Me.Cursor = Gizmox.WebGUI.Forms.Cursors.Default
    End Sub

    Private Sub Finish(options As PrePrintDTO)
        If Not _showWarning Then
            HideWarningMessage()
        End If
        _pdf = Publish(_send, options)
    End Sub

    Private Sub ImprimeMapa(ByVal pkMatricula As Integer, ByVal idTurma As Integer, ByVal periodo As Integer,
          ByVal tipo As DownloadContentType, ByVal dominiosComNotas As Boolean,
          ByVal mostraDominio As Boolean, ByVal impressaoContinua As Boolean, ByVal numeroAlunoOpcao As NumeroAluno,
          ByVal calculaAulasPelosSumarios As Boolean, ByVal anoLetivoTexto As String)

        Dim ensinoBasicoServiceNew As New TurmaServiceNovoLayout
        Dim m = New Matricula(pkMatricula)
        Dim aluno As New IdentAluno(m.Fk_Aluno)

        ' The result is indexed by education level below to choose the year label and the Nivel
        ' text.
        Dim isMatriculaAnual = ensinoBasicoServiceNew.VerificaAnoTurmaPelaTurma(idTurma)
        Dim nivelEnsinoTurma As String = ensinoBasicoServiceNew.DaNivelEnsinoTurma(idTurma)

        ' Grade rows for this enrolment and period; this table is the report's data source, and
        ' its first row also supplies the Alinea text.
        Dim tabelaEB056 = (New InovarServices.EnsinoBasico.Impressao.EB056).ListarA(idTurma, pkMatricula, periodo, calculaAulasPelosSumarios,
                                              _comParametros, True)

        Dim ensinoBasicoService As New InovarServices.EnsinoBasico.TurmaService
        Dim globalService As New InovarServices.GLOBAL_.UtilService
        Dim transita As String = (New MatriculasNovoLayoutService).ListarMencaoByIdMatricula(m.Pk_Matricula, idTurma)

        Dim turmaAtual As New Turma(idTurma)
        Dim an As NomeAnoEscolar
        ' For annual-enrolment classes the year comes from the class; otherwise it comes from the
        ' year the student holds in the class.
        If isMatriculaAnual(NivelEnsino.BasicoSecundarioAnual) Then
            an = New NomeAnoEscolar(turmaAtual.Fk_Ano)
        Else
            an = New NomeAnoEscolar(m.Fk_AnoNaTurma)
        End If

        Dim nivel = an.Designacao
        Dim turmaDesignacao = turmaAtual.Designacao

        Dim enc As DTOEncEducacao
        Dim encEducacao As String = ""
        Dim moradaEE As String = ""
        Dim localidadeEE As String = ""
        Dim codigoPostalEE As String = ""
        enc = (New MatriculaService).DaDadosEncarregadoEducacao(m.Fk_EncarregadoEducacao)
        encEducacao = enc.Nome
        moradaEE = enc.Residencia
        ' Postal code and locality are joined as CP4, a dash, CP3, a space and the locality, so
        ' LocalidadeEE stays empty.
        codigoPostalEE = enc.CP4 & "-" & enc.CP3 & " " & enc.Localidade

        Dim alinea As String = ""
        ' With no rows, Alineas stays empty; only the first row's column is read.
        If tabelaEB056.Rows.Count > 0 Then
            alinea = tabelaEB056.Rows(0).Try("Alinea")
        End If

        ' Support measures and overall appraisal come from the teaching team's interim summaries
        ' for this enrolment and period.
        Dim temp = (New ProfessorService).DaEquipaPedagogicaSintesesIntercalar(m.Pk_Matricula, periodo)

        ' NProcesso holds either the process number or the class order number, depending on the
        ' dialog choice; Nivel shows "--" for the EneSri and AeBiSri levels.
        Dim mapForm = New Relatorios.Alunos.AN14.Construtor With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .EncEducacao = encEducacao,
            .MoradaEE = moradaEE,
            .LocalidadeEE = localidadeEE,
            .CodigoPostalEE = codigoPostalEE,
            .CicloEnsino = nivelEnsinoTurma,
            .AnoLetivo = anoLetivoTexto,
            .Periodo = periodo.ToStringPeriodo(False) + " Intercalar",
            .Ano = ensinoBasicoService.DaNomeAnoTurma(idTurma),
            .Turma = ensinoBasicoService.DaDesignacaoTurma(idTurma),
            .NomeAluno = globalService.ReduzNomeEColocaPriLetraMaiuscula(aluno.Nome),
            .NProcesso = If(numeroAlunoOpcao = PreImpressao_NumeroAluno.NumeroAluno.Processo, aluno.NumeroProcesso,
                            m.NumeroOrdemTurma),
            .Nivel = If(isMatriculaAnual(NivelEnsino.EneSri) OrElse isMatriculaAnual(NivelEnsino.AeBiSri), "--",
                        an.Designacao),
            .MedidasApoio = temp.MedidasApoio,
            .ApreciacaoGlobal = temp.ApreciacaoGlobal,
            .Alineas = alinea,
            .Transita = transita,
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(m.Fk_Nivel)
        }

        ' Transita is filled above but hidden here, as is the global evaluation;
        ' DisciplinaNaMesmaPagina is the inverse of the continuous-printing choice.
        Dim config As New Relatorios.Alunos.AN14.Configuracao With {
            .Intercalar = True,
            .MostraNotaDominio = dominiosComNotas,
            .MostraDominio = mostraDominio,
            .MostraAvaliacaoGlobal = False,
            .MostraTransita = False,
            .DisciplinaNaMesmaPagina = Not impressaoContinua,
            .NumeroAluno = If(numeroAlunoOpcao = PreImpressao_NumeroAluno.NumeroAluno.Processo,
                              Relatorios.Alunos.Enums.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.Ordem)
        }

        Dim report = New Relatorios.Alunos.AN14(mapForm, config)
        report.AddSource(tabelaEB056)
        ' Adds the page in the chosen format to the set that Finish later publishes; the table is
        ' disposed only after this.
        AddPage(report, tipo, False)
        tabelaEB056.Dispose()
    End Sub

#End Region

#Region "Comunicações"

    Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer,
                          dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ' Clears pages and output from any earlier run so the result holds only this enrolment; if
        ' the interim-date check fails, PDF stays Nothing.
        ClearPages()
        _pdf = Nothing

        _send = send
        ' The session comes from the DTO instead of the current request, and warnings are always
        ' suppressed on this path.
        _mysession = dtoR.MySession
        _showWarning = False

        If options Is Nothing Then
            SetPreConfigs(New PrePrintDTO() With {.TodosAlunos = False})
        End If

        If CheckTemDataIntercalar(idTurma, options) Then
            Dim calculaAulasPelosSumarios As Boolean = dtoR.MySession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(
                idTurma)
            Dim anoLetivoTexto As String = dtoR.MySession.AnoLectivo.Texto

            ' Exactly one map is built, for the given enrolment, and then published.
            ImprimeMapa(idMatricula, idTurma, options.Periodo, options.Formato, options.MostraNotaDoDominio,
                        options.MostraDominio, options.ImpressaoContinua, options.NumeroAluno,
                        calculaAulasPelosSumarios, anoLetivoTexto)

            Finish(options)
        End If
    End Sub

#End Region

End Class
