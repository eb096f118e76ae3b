' Builds the interim assessment record for student enrollments and publishes it as a downloadable
' or sent file. There are two entry routes. An interactive click (or Print(send)) goes through
' Print and the PrePrint options dialog. The communications route goes through PrintComunicacoes
' for a single enrollment. Both routes reach ImprimeMapa once per enrollment, which adds one page
' each, and then Finish publishes the pages into _pdf. The fields _mysession, options,
' _showWarning and _encEdus are shared across these calls, so SetDadosRGPD and the session
' assignment must happen before any ImprimeMapa call.
Imports System.Collections.Generic
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports Relatorios.Alunos
Imports System.Data
Imports System
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarMais.Core.Shared
Imports InovarDal.IdentOrmModel
Imports InovarServices.GLOBAL_
Imports InovarDal
Imports InovarServices.EnsinoBasico
Imports InovarDal.DALENSINOBASICO
Imports InovarMais.Reporting
Imports InovarServices.DALDTOs
Imports InovarServices
Imports MembershipRolesProfiles.RGPD

''' <summary>
''' The three implemented interfaces let a host run the report by button click, by Print(send), or
''' through PrintComunicacoes for one enrollment.
''' </summary>
Public Class EB060C
    Inherits ButtonTelerik
    Implements IAmReportButton,
               IHaveDadosSensiveis,
               IAmReportComunicacoes

    ''' <summary>
    ''' Passed to PublishWithFileName in Finish. Only Print(send) and PrintComunicacoes change it
    ''' from its default of True.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by PublishWithFileName. PrintComunicacoes clears it first, so a run
    ''' that stops early leaves it Nothing.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Guardian records gathered while pages are built and used only for the address access log.
    ''' SetDadosRGPD recreates the list on each run.
    ''' </summary>
    Private _encEdus As List(Of DTOEncEducacao)
    Private _mysession As SessionHelper
    ''' <summary>
    ''' True only for the interactive click path. It decides whether MyMsg warnings are shown and
    ''' whether Finish hides the warning message.
    ''' </summary>
    Private _showWarning As Boolean

    Public Sub New()
        ' The label comes from PrintHelper, combining the type name with the report code.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB060c")
        ButtonToolTip = "Registo de Avaliação Intercalar"
        SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from ButtonText on every read. The value is used as the page report ID,
            ' the RGPD description and the published file name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property
    ''' <summary>
    ''' Stores the send flag, then runs the same flow as a button click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {InovarServices.EnsinoBasico.NivelEnsino.Infantil, InovarServices.EnsinoBasico.NivelEnsino.Fundamental_1}
        End Get
    End Property
    ''' <summary>
    ''' Every enum value is first set to False, so the dictionary holds an entry for each member.
    ''' Reading an unrequested member, for example one not among the five set below, returns False
    ''' instead of failing.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            With r
                For Each suit In [Enum].GetValues(GetType(ReportDataNeeded))
                    .Item(CType(suit, ReportDataNeeded)) = False
                Next
                .Item(ReportDataNeeded.Aluno) = True
                .Item(ReportDataNeeded.Alunos) = True
                .Item(ReportDataNeeded.Turma) = True
                .Item(ReportDataNeeded.AnoLectivo) = True
                .Item(ReportDataNeeded.TodasSituacoes) = True
            End With
            Return r
        End Get
    End Property
    ''' <summary>
    ''' Set through SetPreConfigs or by the default builders below. It is kept between runs, so a
    ''' later run reuses the last options assigned.
    ''' </summary>
    Dim options As PrePrintDTO
    Public Sub SetPreConfigs(options As PrePrintDTO)

        Me.options = options
    End Sub

    Private Sub Print()

        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        _showWarning = True

        ' The session must be loaded here because Imprime and ImprimeMapa read the class,
        ' enrollments and school year from it.
        _mysession = SessionHelper.GetFromSession

        SetDadosRGPD(RGPD_Helper.GetEntidadeUtilizador)

        If ReportingHelper.From_Comunicacoes_Email Then

            _showWarning = False

            If Me.options Is Nothing Then
                SetPreConfigs(New PrePrintDTO() With {
                    .TodosAlunos = False
                })
            End If
            Imprime(Me.options)

        Else

            ' The interactive route needs a selected class; otherwise it warns and stops before
            ' opening the dialog.
            If _mysession.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If

            ' The dialog calls Imprime with the chosen options. Schools using semesters are
            ' offered an interim moment instead of a period.
            PrePrint.Open(AddressOf Imprime,
                          If(EnsinoBasico.Vars.SingularCases.EscolaUsaSemestres(_mysession.AnoLectivo.Inteiro),
                             PrePrint.Opcao.MomentoIntercalar,
                             PrePrint.Opcao.Periodo),
                          PrePrint.Opcao.TodosAlunos,
                          PrePrint.Opcao.PDF_DOC,
                          PrePrint.Opcao.PDAs,
                          PrePrint.Opcao.ImpressaoContinua,
                          PrePrint.Opcao.NumeroAluno,
                          PrePrint.Opcao.ComMorada,
                          PrePrint.Opcao.FolhaEmBrancoSeparar)
        End If

    End Sub
    ''' <summary>
    ''' Returns False only when the class has no interim date for the period and no moment was
    ''' chosen. For example, Periodo 2 with no date but a chosen moment still returns True.
    ''' </summary>
    Private Function ChecktemDataIntercalar(idTurma As Integer, options As PrePrintDTO) As Boolean
        If InovarServices.EnsinoBasico.AnoLectivoService.HasDataIntercalar(options.Periodo, idTurma) = False AndAlso options.MomentoIntercalar Is Nothing Then
            If _showWarning Then
                MyMsg.W($"Não é possível imprimir este relatório porque a data intercalar do {Resources.Lang.Periodo.ToLower} não está definida.")
            End If
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Every early exit skips Finish, so nothing is published for that run.
    ''' </summary>
    Private Sub Imprime(options As PrePrintDTO)

        If ChecktemDataIntercalar(_mysession.Report.FK_Turma, options) = False Then
            Exit Sub
        End If

        ' When printing only selected students, at least one enrollment must be selected in the
        ' session.
        If options.TodosAlunos = False AndAlso _mysession.Report.Matriculas.Count = 0 Then
            If _showWarning Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            End If
            Exit Sub
        End If

        If options.TodosAlunos Then
            ' Takes only enrollments with situation Frequentado or Ativo, ordered by student name,
            ' so the pages come out alphabetically.
            For Each item In New TurmaServiceNovoLayout().DaListaAlunosTurma(_mysession.Report.FK_Turma, {SituacaoMatricula.Frequentado, SituacaoMatricula.Ativo}).OrderBy(Function(x) x.NomeAluno)
                ImprimeMapa(item.FK_Matricula,
                            options.Formato,
                            options.Periodo,
                            options.PDAsPreenchidas,
                            options.ImpressaoContinua,
                            options.NumeroAluno,
                            options.ComMorada,
                            options.MomentoIntercalar)
            Next
        Else
            If _mysession.Report.Matriculas.Count > 0 Then
                ' Enrollment ids are read from the keys and printed in the collection's own order.
                For Each item In _mysession.Report.Matriculas
                    ImprimeMapa(item.Key,
                                options.Formato,
                                options.Periodo,
                                options.PDAsPreenchidas,
                                options.ImpressaoContinua,
                                options.NumeroAluno,
                                options.ComMorada,
                                options.MomentoIntercalar)
                Next
            End If
        End If
        ' Publishes every page added by the ImprimeMapa calls above.
        Finish(options)

    End Sub
    ''' <summary>
    ''' Adds one page for one enrollment. It gathers the grade table, syntheses, class and teacher
    ''' data, the year label, guardian data and attendance counts into an EB060b report.
    ''' </summary>
    Private Sub ImprimeMapa(pkMatricula As Integer,
                            tipo As DownloadContentType,
                            periodo As Integer,
                            fillPDA As Boolean,
                            impressaoContinua As Boolean,
                            numeroAluno As PreImpressao_NumeroAluno.NumeroAluno,
                            comMorada As Boolean,
                            momentoIntercalar As OrganizacaoPeriodo)

        Dim matricula As New InovarDal.DALENSINOBASICO.Matricula(pkMatricula)

        Dim OMnomecicloEnsino As String = New TurmaServiceNovoLayout().DaNivelEnsinoTurma(matricula.Fk_Turma)
        Dim OMtemAulasLancadas As Boolean = _mysession.ConfigTurmaGlobal.CalculaAulasPelosSumarios(matricula.Fk_Turma)
        Dim OMnomeperiodo As String = SemestresReportsHelper.GetNomePeriodoSemestreOuNormal(matricula.Fk_Turma, periodo)
        Dim mapActividades As String = ""
        Dim mapApreciacaoGlobal As String = ""


        Dim OMdt As New DataTable
        ' With no moment, data comes from the period-based EB060 listing and the period interim
        ' syntheses. With a moment, the semester listing and the moment syntheses are used
        ' instead, and the period name is replaced by the moment name.
        If momentoIntercalar Is Nothing Then
            OMdt = New InovarServices.EnsinoBasico.Impressao.EB060().ListarC(matricula.Fk_Turma, pkMatricula, matricula.Fk_Nivel, periodo, OMtemAulasLancadas, True)

            Dim sinteses = New ProfessorService().DaEquipaPedagogicaSintesesIntercalar(pkMatricula, periodo)
            mapActividades = sinteses.MedidasApoio
            mapApreciacaoGlobal = sinteses.ApreciacaoGlobal
        Else
            OMdt = New InovarServices.Semestres.Relatorios.EB060a().ListarA(matricula.Fk_Turma, pkMatricula, matricula.Fk_Nivel, OMtemAulasLancadas, True, momentoIntercalar)

            Dim sinteses = New ProfessorService().DaEquipaPedagogicaSinteses(pkMatricula, momentoIntercalar.Id)
            mapActividades = sinteses.MedidasApoio
            mapApreciacaoGlobal = sinteses.ApreciacaoGlobal
            OMnomeperiodo = SemestresReportsHelper.GetNomeMomento(momentoIntercalar.Id)

            periodo = momentoIntercalar.Id
        End If
        Dim aluno = New InovarServices.GLOBAL_.AlunoService().GetIdentificacaoSimples(matricula.Fk_Aluno)

        Dim turma As New InovarDal.DALENSINOBASICO.Turma(matricula.Fk_Turma)
        Dim prof As New InovarDal.DALIDENT.Professor(turma.Fk_ProfessorDirectorTurma)
        Dim anoEscolar As New InovarDal.DALIDENT.NomeAnoEscolar(matricula.Fk_AnoNaTurma)

        Dim OMAno As String = ""
        ' For levels 1 to 4, the year label depends on the child's age at 31 December of the
        ' school year: age 3 maps to id 1, age 4 to id 2, and any other age to id 3. Other levels
        ' use the class year designation followed by "º Ano".
        If matricula.Fk_Nivel.IsIn({1, 2, 3, 4}) Then
            Dim ident As New InovarDal.DALIDENT.IdentAluno(matricula.Fk_Aluno)
            Dim tempIdade As Integer = New InovarServices.GLOBAL_.UtilService().CalculaIdade(ident.Nascimento, New Date(_mysession.AnoLectivo.Inteiro, 12, 31))
            Dim idestudante As Integer = 0
            Select Case tempIdade
                Case 3
                    idestudante = 1
                Case 4
                    idestudante = 2
                Case Else
                    idestudante = 3
            End Select
            OMAno = New InovarDal.DALIDENT.NomeAnoEscolar(idestudante).Designacao
        Else
            OMAno = New InovarDal.DALIDENT.NomeAnoEscolar(matricula.Fk_AnoNaTurma).Designacao & "º Ano"
        End If

        Dim OMtextoTurma As String = turma.Designacao

        Dim EncEducacao = New MatriculaService().DaDadosEncarregadoEducacao(matricula.Fk_EncarregadoEducacao)

        Dim EE_Nome As String = EncEducacao.Nome
        Dim EE_Morada As String = EncEducacao.Residencia
        ' Formatted as "CP4-CP3 Localidade". Because the locality is already included here,
        ' LocalidadeEE is passed empty.
        Dim EE_CodigoPostal As String = EncEducacao.CP4 & "-" & EncEducacao.CP3 & " " & EncEducacao.Localidade
        ' Recorded so Finish can log access to this guardian's address.
        _encEdus.Add(EncEducacao)

        Dim alineas As String = ""
        Dim OMprevistas As String = ""
        Dim OMdadas As String = ""
        Dim OMAssistidas As String = ""

        ' Only the first row feeds the attendance fields. An empty table leaves them as empty
        ' strings.
        If OMdt.Rows.Count > 0 Then
            Dim itemDT = OMdt.Rows(0)
            ' Each count is shown only when it is greater than 0; otherwise "-" is shown. For
            ' example, A_Dadas of 0 prints "-".
            If fillPDA Then
                OMprevistas = If(itemDT.Try("A_Previstas", 0) > 0, itemDT.Try("A_Previstas"), "-")
                OMdadas = If(itemDT.Try("A_Dadas", 0) > 0, itemDT.Try("A_Dadas"), "-")
                OMAssistidas = If(itemDT.Try("A_Assistidas", 0) > 0, itemDT.Try("A_Assistidas"), "-")
            End If
            alineas = itemDT.Try("Alinea")
            Dim OMjust = itemDT.Try("F_Justificadas", 0)
            Dim OMinJust = itemDT.Try("F_InJustificadas", 0)
        End If

        ' The label depends on whether the class counts attendance by day.
        Dim OMaulasOuDias = If(New PDAsService().PorDia(matricula.Fk_Turma) = True, "DIAS DE AULAS", "AULAS")

        ' NProcesso uses the student's process number when the Processo option is chosen, and
        ' otherwise the student's order number in the class. Continuous printing turns off keeping
        ' a subject on one page.
        Dim ombapreson As New Global.Relatorios.Alunos.EB060b(New Global.Relatorios.Alunos.EB060b.Construtor With {
            .IDRelatorio = NomeReduzidoRelatorio,
            .A_Assistidas = OMAssistidas,
            .A_Dadas = OMdadas,
            .A_Previstas = OMprevistas,
            .Alineas = alineas,
            .Ano = OMAno,
            .AulasOuDias = OMaulasOuDias,
            .AnoLetivo = _mysession.AnoLectivo.Texto,
            .CicloEnsino = OMnomecicloEnsino,
            .CodigoPostalEE = EE_CodigoPostal,
            .EncEducacao = EE_Nome,
            .LocalidadeEE = "",
            .MoradaEE = EE_Morada,
            .NomeAluno = aluno.Nome,
            .NProcesso = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, CStr(aluno.Processo), CStr(matricula.NumeroOrdemTurma)),
            .Periodo = OMnomeperiodo,
            .ProfessorTitular = prof.Nome,
            .TituloDocente = InovarServices.EnsinoBasico.UtilService.GetDirectorDesignation(matricula.Fk_Nivel),
            .Turma = OMtextoTurma,
            .MedidasApoio = mapActividades,
            .ApreciacaoGlobal = mapApreciacaoGlobal
        }, New Global.Relatorios.Alunos.EB060b.Configuracao With {
        .MostraAvaliacaoGlobal = False,
        .Intercalar = True,
        .MostraTransita = False,
        .DisciplinaNaMesmaPagina = Not impressaoContinua,
        .NumeroAluno = If(numeroAluno = PreImpressao_NumeroAluno.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.Processo, Relatorios.Alunos.Enums.NumeroAluno.NumeroOrdem),
        .MostraMorada = comMorada
        })

        ' The table is disposed only after the page has been added.
        ombapreson.AddSource(OMdt)
        AddPage(ombapreson, tipo, False)
        OMdt.Dispose()


    End Sub
    ''' <summary>
    ''' The address access log is written only when addresses were printed, using every guardian
    ''' collected in this run.
    ''' </summary>
    Private Sub Finish(options As PrePrintDTO)
        If _showWarning = False Then
            HideWarningMessage()
        End If
        _pdf = PublishWithFileName(_send, options, NomeReduzidoRelatorio)
        If options.ComMorada Then
            SaveRGPDLog(_encEdus)
        End If
    End Sub

    ''' <summary>
    ''' Resets the guardian list, so this call must come before any ImprimeMapa call in each run.
    ''' </summary>
    Private Sub SetDadosRGPD(entidadeUser As RGPD_LOG_Entidade)
        RGPD_SetDados(entidadeUser, $"{NomeReduzidoRelatorio} {NomeExtensoRelatorio}")
        _encEdus = New List(Of DTOEncEducacao)
    End Sub


    Private Sub SaveRGPDLog(encEdus As IEnumerable(Of DTOEncEducacao))
        RGPD_SaveLog(InovarServices.RGPD_Helper.GetEntidadesFromEncEdus(encEdus, BdItem.EncarregadoEducacao), New List(Of String) From {"Morada"})
    End Sub

    ''' <summary>
    ''' Prints one enrollment for the communications route. Pages and _pdf are cleared first so
    ''' output from an earlier run is not republished. If the interim date check fails, nothing is
    ''' printed and _pdf stays Nothing.
    ''' </summary>
    Public Sub PrintComunicacoes(send As Boolean, idMatricula As Integer, idAluno As Integer, idTurma As Integer, dtoR As DTOReport) Implements IAmReportComunicacoes.PrintComunicacoes
        ClearPages()
        _pdf = Nothing
        _send = send


        _showWarning = False
        ' Default options are created only when none were preset, so any earlier SetPreConfigs
        ' call still applies.
        If Me.options Is Nothing Then
            SetPreConfigs(New PrePrintDTO() With {
                .TodosAlunos = False
            })
        End If

        If ChecktemDataIntercalar(idTurma, options) Then

            ' The session comes from the caller's DTO rather than the current web session. It must
            ' be set before ImprimeMapa reads it.
            _mysession = dtoR.MySession

            SetDadosRGPD(dtoR.GetEntidadeUtilizador())

            ImprimeMapa(idMatricula,
                        options.Formato,
                        options.Periodo,
                        options.PDAsPreenchidas,
                        options.ImpressaoContinua,
                        options.NumeroAluno,
                        options.ComMorada,
                        options.MomentoIntercalar)

            Finish(options)
        End If
    End Sub

End Class
