' Report button for the enrolment bulletin and renewal, limited to the Oportunidade and Cidadania
' programmes, with a level check taken from the student's current enrolment and class. Print
' checks the session selection and loads enrolment and class data for the student in the current
' school year. It stops unless one of four levels is flagged. It then opens PrePrint with the
' option list, and StartPrinting runs StartPrint and FinishPrint over one shared DTOReport.
' StartPrint builds the input for the Impressao.EB017 service and adds the page, and FinishPrint
' stores the published bytes in _pdf, using _send as set before the flow began.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports System.IO
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico

Public Class EB017b
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    Public Sub New()
        ' The caption is derived by PrintHelper from ToString and the fixed code. A click runs the
        ' parameterless Print, which keeps the current _send.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB017b")

        ButtonToolTip = "Boletim/Renovação de Matrícula (Oportunidades)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Starts True and changes only through Print(send); it is never reset, so later clicks reuse
    ''' the last value passed in.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' These three are filled in Print from the enrolment lookup each time Print gets past the
    ''' student check.
    ''' </summary>
    Dim _turma As String
    Dim _pkTurma As Integer
    Dim _ano As String
    ''' <summary>
    ''' Nothing until FinishPrint first runs, then replaced by each publish.
    ''' </summary>
    Dim _pdf As Byte()

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Passes ButtonText, already produced by the same helper in the constructor, through
    ''' DevolveNomeRelatorioComCertificacao again. This name feeds the input Id and the published
    ''' file name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag and starts the flow; PDF reflects this call only after FinishPrint has run
    ''' at the end of the PrePrint and task chain.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.PrimeiroCiclo, NivelEnsino.SegundoCiclo, NivelEnsino.TerceiroCiclo, NivelEnsino.CursoDeEDAdultosNSFII, NivelEnsino.EFA, NivelEnsino.ProfissionalSocioCultural, NivelEnsino.OportunidadeVocacional, NivelEnsino.ProgramaCidadania}
        End Get
    End Property

    ''' <summary>
    ''' Adds a False entry for every ReportDataNeeded member so any key can be read, then marks only
    ''' Aluno as needed. A new dictionary is built on each read.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each e As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                dic(CType(e, ReportDataNeeded)) = False
            Next

            dic(ReportDataNeeded.Aluno) = True

            Return dic
        End Get
    End Property


    Private Sub Print()
        Dim session = SessionHelper.GetFromSession

        ' Stops with a warning when the enrolment id or the student id is 0.
        If UiExtensions.IsIn(0, {session.Report.FK_Matricula, session.Report.FK_Aluno}) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If
        Dim matriculaService As New MatriculasNovoLayoutService
        Dim dadosAluno = matriculaService.DaMatriculaETurma(session.Report.FK_Aluno, SessionHelper.GetFromSession.AnoLectivo.Inteiro, False)

        _turma = dadosAluno.TurmaDesignacao
        _pkTurma = dadosAluno.Pk_Turma
        _ano = dadosAluno.AnoNomeExtensoTurma
        ' The level id, not a year id, is what goes to VerificaNivelPeloAno below.
        Dim fkNivel As Integer = dadosAluno.Fk_Nivel

        Dim turmaService As New TurmaServiceNovoLayout

        ' Only the level map gates printing here; no numeric range applies. If EFA,
        ' ProfissionalSocioCultural, OportunidadeVocacional and ProgramaCidadania are all False,
        ' the warning shows and nothing opens, even for levels listed in NiveisEnsino such as
        ' PrimeiroCiclo.
        Dim levels = turmaService.VerificaNivelPeloAno(fkNivel)

        'tem de ficar disponivel apenas para os programas Oportunidade e Cidadania
        If Not levels.Item(NivelEnsino.EFA) AndAlso Not levels.Item(NivelEnsino.ProfissionalSocioCultural) AndAlso Not levels.Item(NivelEnsino.OportunidadeVocacional) AndAlso Not levels.Item(NivelEnsino.ProgramaCidadania) Then
            MyMsg.W("O relatório está apenas disponível para o Programa de Oportunidade e Programa Cidadania.")
            Exit Sub
        End If

        ' cria uma tarefa para ir buscar os dados
        ' em simultaneo com a exibiçao dos formularios de 
        ' parametros
        Dim startTask As Action(Of PrePrintDTO) = AddressOf StartPrinting

        ' definir as opções que se quer mostrar
        Dim opt = {
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TextoBoletimRenovacao, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TituloBoletimMatricula, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MudancaEscola, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TituloParaObservacoes, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.AutorizacaoSaida, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ApenasDadosDoAlunoEEncEdc, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Moral, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraConsentimentos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraEnquadramento, New Object() {}),
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.LegendaFolhaSeparada, New Object() {"Legenda em folha separada", CType(Sub(x As Boolean, ops As PrePrintDTO) ops.LegendaFolhaSeparada = x, Action(Of Boolean, PrePrintDTO)), True})
            }

        ' Compared with EB017M, this list leaves out ImpressaoSemDados,
        ' QuestionariosPaginaSeguinte and DadosDoAnoLectivoSeguinte. Only LegendaFolhaSeparada
        ' carries extra data: a label, a setter into PrePrintDTO, and True.
        PrePrint.Open(startTask, opt)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim rp As New DTOReport With {.PrePrintConfis = data}
        ' The IP is read from this control before the task starts and carried in rp.
        rp.IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        ' One rp instance is shared by both delegates, so publishing sees the same options the
        ' input was built from.
        Call New ASyncTask(300, "", Nothing).Run(
            AddressOf StartPrint, rp,
            AddressOf FinishPrint, rp
         )
    End Sub
    Private Sub StartPrint(param As DTOReport)
        ' Uses the Impressao.EB017 service. Its input below sets no AnoLetivo, ImpressaoSemDados,
        ' ComRespostasPreenchidas or QuestionariosPaginaSeguinte.
        Dim serv As New Impressao.EB017

        Dim alunosIds = param.MySession.Report.Matriculas.Values.ToList
        Dim turmaId = param.MySession.Report.FK_Turma

        If param.PrePrintConfis.TodosAlunos Then
            alunosIds = New List(Of Integer)
        ElseIf alunosIds.Count = 0 Then
            alunosIds = {param.MySession.Report.FK_Aluno}.ToList
        End If

        Dim input = New InovarServices.EnsinoBasico.Impressao.EB017.Input With {
            .AlunosId = alunosIds,
            .BoletimNoTitulo = param.PrePrintConfis.TituloBoletimMatricula,
            .Comentario = param.PrePrintConfis.TextoBoletimRenovacao,
            .ContentType = param.PrePrintConfis.Formato,
            .Id = NomeReduzidoRelatorio,
            .MostraAnoSeguinte = param.PrePrintConfis.MostraAnoLectivoSeguinte,
            .TextoRodape = param.MyApp.Config.TextoRodapeBoletimMatriculas,
            .TituloTextoRodape = param.PrePrintConfis.TituloParaObservacoes,
            .TurmaId = turmaId,
            .MudancaEscola = param.PrePrintConfis.MudancaDeEscola,
            .MostraAutorizacaoSaida = param.PrePrintConfis.MostraAutorizacaoSaida,
            .MostraAutorizacaoSaida_Acompanhado = param.PrePrintConfis.MostraAutorizacaoSaida_Acompanhado,
            .MostraAutorizacaoSaida_Furos = param.PrePrintConfis.MostraAutorizacaoSaida_Furos,
            .MostraAutorizacaoSaida_HoraAlmoco = param.PrePrintConfis.MostraAutorizacaoSaida_HoraAlmoco,
            .MostraAutorizacaoSaida_Intervalos = param.PrePrintConfis.MostraAutorizacaoSaida_Intervalos,
            .MostraAutorizacaoSaida_Livre = param.PrePrintConfis.MostraAutorizacaoSaida_Livre,
            .MostraAutorizacaoSaida_UltimoTempo = param.PrePrintConfis.MostraAutorizacaoSaida_UltimoTempo,
            .ApenasDadosDoAlunoEEncEdc = param.PrePrintConfis.ApenasDadosDoAlunoEEncEdc,
            .MostraMoral = param.PrePrintConfis.Moral,
            .MostraConsentimentos = param.PrePrintConfis.MostraConsentimentos,
            .MostraEnquadramento = param.PrePrintConfis.MostraEnquadramento,
            .LegendaFolhaSeparada = param.PrePrintConfis.LegendaFolhaSeparada
        }
        ' Short name and tooltip text joined by one space, used as the file name given to the
        ' service.
        Dim reportFileName As String = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' The rendered result, built from the input, IP, fixed "InovarAlunos" string, file name
        ' and the user's entity from RGPD_Helper, is added as a page.
        Me.AddPage(serv.Print(input, param.IP, "InovarAlunos", reportFileName, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User)))
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' Reads _send when publishing, and the returned bytes become the value of PDF.
        _pdf = Me.PublishWithFileName(_send, param.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub

End Class
