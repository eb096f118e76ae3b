' Report button for the enrolment bulletin and renewal: it checks the selected student, allows
' printing only for certain years or levels, collects print options, then builds and publishes the
' document. A click or Print(send) enters the private Print, which checks the session selection
' and the enrolment's year, then gives StartPrinting to PrePrint.Open as the callback for the
' chosen options. StartPrinting runs StartPrint and FinishPrint through an ASyncTask that shares
' one DTOReport. StartPrint builds the service input and adds the rendered page, and FinishPrint
' publishes it and stores the bytes in _pdf. _send is set before the flow starts and is read only
' at publish time.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports System.IO
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico

Public Class EB017M
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' The caption comes from PrintHelper, applied to this instance's ToString and the fixed code.
    ''' A click is wired to the parameterless Print, so clicking follows the same path as
    ''' Print(send) but uses whatever _send currently holds.
    ''' </summary>
    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB017M")

        ButtonToolTip = "Boletim/Renovação de Matrícula (pré escolar e ensino básico até ao 8º ano)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Starts True and changes only through Print(send). It is never reset, so a later click
    ''' publishes with the last value passed in.
    ''' </summary>
    Dim _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until FinishPrint first runs; each later run replaces it.
    ''' </summary>
    Dim _pdf As Byte()

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' ButtonText was already produced by DevolveNomeRelatorioComCertificacao in the constructor
    ''' and goes through it again here. The result fills the input Id, the file name parts and the
    ''' published name.
    ''' </summary>
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, Me.ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Only stores the flag and starts the flow. _pdf is written in FinishPrint at the end of the
    ''' PrePrint callback and task chain, so PDF reflects this call only once that chain has
    ''' finished.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {NivelEnsino.PreEscolar, NivelEnsino.PrimeiroCiclo, NivelEnsino.SegundoCiclo, NivelEnsino.TerceiroCiclo}
        End Get
    End Property

    ''' <summary>
    ''' Every ReportDataNeeded member first gets a key set to False, so callers can index any member
    ''' without a missing key; only Aluno is then switched to True. A new dictionary is built on
    ''' each read.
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

        ' Stops with a warning when either the enrolment id or the student id is 0; for example,
        ' FK_Matricula 0 with FK_Aluno 57 still stops here.
        If UiExtensions.IsIn(0, {session.Report.FK_Matricula, session.Report.FK_Aluno}) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Exit Sub
        End If

        ' The enrolment's year drives both the numeric range checks below and the level lookup
        ' from TurmaServiceNovoLayout.
        Dim fkAno = New MatriculaService().Get_FKAno(session.Report.FK_Matricula)

        Dim turmaService As New TurmaServiceNovoLayout
        Dim levels = turmaService.VerificaNivelPeloAno(fkAno)

        'deverá Apenas ficar disponível para o pré-escolar e ensino básico até ao 8º ano (inclusive) 
        Dim preEscolarEBasico = fkAno.IsBetween(1, 12)
        Dim outrosAnos = fkAno.IsBetween(18, 23) OrElse fkAno.IsBetween(42, 45)
        Dim ensinoArticulado = levels.Item(NivelEnsino.EnsinoArticulado)
        ' Printing continues when any one of four conditions holds: the year in 1 to 12, the year
        ' in 18 to 23 or 42 to 45 (as IsBetween tests them), or the level map flagging
        ' EnsinoArticulado or OportunidadeVocacional. For example, year 5 passes on the first
        ' range alone, while year 30 passes only if one of the two level flags is True.
        If Not preEscolarEBasico AndAlso Not outrosAnos AndAlso Not ensinoArticulado AndAlso Not levels.Item(NivelEnsino.OportunidadeVocacional) Then
            MyMsg.W("O relatório está apenas disponivel para o ensino préscolar e ensino básico até ao 8º ano.")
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
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ImpressaoSemDados, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.QuestionariosPaginaSeguinte, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MudancaEscola, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TituloParaObservacoes, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DadosDoAnoLectivoSeguinte, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.AutorizacaoSaida, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ApenasDadosDoAlunoEEncEdc, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Moral, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraConsentimentos, New Object() {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraEnquadramento, New Object() {}),
             Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.LegendaFolhaSeparada, New Object() {"Legenda em folha separada", CType(Sub(x As Boolean, ops As PrePrintDTO) ops.LegendaFolhaSeparada = x, Action(Of Boolean, PrePrintDTO)), True})
            }

        ' Each tuple names an option to show. Only the LegendaFolhaSeparada entry carries extra
        ' data: a label, a setter that writes the chosen value into
        ' PrePrintDTO.LegendaFolhaSeparada, and True. StartPrinting receives the PrePrintDTO
        ' filled from these options.
        PrePrint.Open(startTask, opt)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim rp As New DTOReport With {.PrePrintConfis = data}
        ' The caller IP is read from this control here, before the task starts, and travels in rp
        ' to StartPrint.
        rp.IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        ' The same rp instance goes to both delegates, so FinishPrint publishes with the
        ' PrePrintConfis that StartPrint used.
        Call New ASyncTask(300, "", Nothing).Run(
            AddressOf StartPrint, rp,
            AddressOf FinishPrint, rp
         )
    End Sub
    Private Sub StartPrint(param As DTOReport)
        Dim serv As New InovarServices.EnsinoBasico.Impressao.EB017M

        Dim alunosIds = param.MySession.Report.Matriculas.Values.ToList
        Dim turmaId = param.MySession.Report.FK_Turma

        If param.PrePrintConfis.TodosAlunos Then
            alunosIds = New List(Of Integer)
        ElseIf alunosIds.Count = 0 Then
            alunosIds = {param.MySession.Report.FK_Aluno}.ToList
        End If

        Dim anoLectivoInt = param.MySession.AnoLectivo.Inteiro
        ' Always False, so this button never sets ComRespostasPreenchidas.
        Dim outroParam As Boolean = False

        Dim input = New InovarServices.EnsinoBasico.Impressao.EB017M.Input With {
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
            .AnoLetivo = anoLectivoInt,
            .ImpressaoSemDados = param.PrePrintConfis.ImpressaoSemDados,
            .ComRespostasPreenchidas = outroParam,
            .QuestionariosPaginaSeguinte = param.PrePrintConfis.QuestionariosPaginaSeguinte,
            .MostraMoral = param.PrePrintConfis.Moral,
            .MostraConsentimentos = param.PrePrintConfis.MostraConsentimentos,
            .MostraEnquadramento = param.PrePrintConfis.MostraEnquadramento,
            .LegendaFolhaSeparada = param.PrePrintConfis.LegendaFolhaSeparada
        }
        ' Joins the short name and the tooltip text with a single space; the service receives this
        ' as the file name.
        Dim reportFileName As String = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio

        ' The service receives the input, the caller IP, the fixed "InovarAlunos" string, the file
        ' name and the user's entity from RGPD_Helper. Its result is added as a page of this
        ' button's report.
        Me.AddPage(serv.Print(input, param.IP, "InovarAlunos", reportFileName, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User)))
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' Uses _send as it stands when this runs, and the short name for the published file; the
        ' returned bytes become the value of PDF.
        _pdf = Me.PublishWithFileName(_send, param.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub

End Class
