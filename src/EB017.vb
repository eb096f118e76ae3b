Imports InovarDal.DALIDENT
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports InovarMais.Reporting
Imports InovarServices
Imports InovarServices.EnsinoBasico.Impressao
Imports InovarServices.EnsinoBasico

Imports MembershipRolesProfiles.RGPD
Imports MembershipRolesProfiles.Utilizadores

''' <summary>
''' Enrolment or renewal form. Unlike EB014, it writes no RGPD log itself; it hands the IP, view and
''' user entity to the print service.
''' </summary>
Public Class EB017
    Inherits ButtonTelerik
    Implements IAmReportButton, IHaveDadosSensiveis

    ''' <summary>
    ''' Starts True and changes only through Print(send); FinishPrint reads it when publishing, so
    ''' the last value set stays in effect for later runs.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Filled only by FinishPrint. If a run stops at a warning or never reaches the async task, PDF
    ''' keeps returning whatever an earlier run stored.
    ''' </summary>
    Private _pdf As Byte()

    Public Sub New()
        ' The caption is built from the base type's text and the fixed code; NomeReduzidoRelatorio
        ' later passes this caption back through the same helper.
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), "EB017")
        ButtonToolTip = "Boletim/Renovação de Matrícula (4º ao 8º ano, CEFs e Vocacionais)"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Hands back the array FinishPrint stored, or Nothing until a print has finished.
    ''' </summary>
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Me._pdf
        End Get
    End Property

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            ' The long report name is the tooltip, so changing the tooltip text also changes the
            ' name used in the vista label in StartPrint.
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Feeds the already-built ButtonText back into the helper, so the short name is the
            ' helper's output for its own earlier output. It is used as the input Id, in the vista
            ' label and as the published file name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(MyBase.ToString(), ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Entry used through IAmReportButton. It stores the send flag before running the same checks
    ''' as the button click, because the flag is only read much later in FinishPrint.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Builds a new array of eight levels on each call.
            Return {
                    NivelEnsino.PrimeiroCiclo,
                    NivelEnsino.SegundoCiclo,
                    NivelEnsino.TerceiroCiclo,
                    NivelEnsino.Vocacional1,
                    NivelEnsino.Vocacional2,
                    NivelEnsino.Vocacional3,
                    NivelEnsino.CEF,
                    NivelEnsino.EnsinoFundamentalADistancia
                }
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Rebuilt on every read, so a caller can change the returned dictionary without
            ' affecting later reads.
            Dim dataNeed As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Each enum value is first set to False so that every key exists. For example, an enum
            ' with Aluno plus three other members yields four entries, and only Aluno is True.
            For Each v As Object In [Enum].GetValues(GetType(ReportDataNeeded))
                dataNeed(v) = False
            Next
            dataNeed(ReportDataNeeded.Aluno) = True
            Return dataNeed
        End Get
    End Property

    Private Sub Print()
        ' The session snapshot supplies the enrolment and student ids checked below. The async
        ' path later reads the session from param.MySession instead.
        Dim ses = SessionHelper.GetFromSession()

        ' Both the enrolment and the student must be nonzero before the year can be looked up.
        If UiExtensions.IsIn(0, {ses.Report.FK_Matricula, ses.Report.FK_Aluno}) Then
            ' With either id at zero, nothing else runs: no year lookup and no dialog.
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
        Else
            ' The year comes from the selected enrolment. The municipal check runs first and sends
            ' the user to EB017M when the report is not available for that year.
            Dim anoEnsino As Integer = New MatriculaService().Get_FKAno(ses.Report.FK_Matricula)
            ' The check receives this button instance as well as the year, so the result may
            ' depend on which report is asking.
            If Not EnsinoBasico.Vars.SingularCases.Municipios_IsReportDisponivel(Me, anoEnsino) Then
                MyMsg.W("Este relatório não está disponivel para o ano de ensino selecionado." & Environment.NewLine &
                        "Por favor utilize o relatório EB017M.")
            Else
                ' The level lookup only decides the CEF and distance-learning cases. The numeric
                ' ranges below are tested on the raw year and do not use it.
                Dim dics = New TurmaServiceNovoLayout().VerificaNivelPeloAno(anoEnsino)
                ' If any one of these year ranges matches, or the level is CEF or distance
                ' learning, the dialog is allowed to open.
                Dim is1o = anoEnsino.IsBetween(8, 12)
                ' Two separate year ranges both count as one category. A year in either range
                ' passes even when the level lookup reports neither CEF nor distance learning.
                Dim isvoc = anoEnsino.IsBetween(18, 23) OrElse anoEnsino.IsBetween(42, 45)
                Dim isCEF = dics(NivelEnsino.CEF)
                If Not is1o AndAlso Not isvoc AndAlso Not isCEF AndAlso Not dics(NivelEnsino.EnsinoFundamentalADistancia) Then
                    MyMsg.W("O relatório está apenas disponivel do 4º ao 8º ano, CEFs e Vocacionais.")
                Else
                    ' The last option has no named member, so it is created by its number. The
                    ' tuple carries its label, a setter that stores the choice in
                    ' LegendaFolhaSeparada, and True.
                    PrePrint.Open(AddressOf StartPrinting,
                                   Tuple.Create(PrePrint.Opcao.TituloRodapeBoletimRenovacao, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.TextoBoletimRenovacao, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.TituloBoletimMatricula, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.MudancaEscola, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.TituloParaObservacoes, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.DadosDoAnoLectivoSeguinte, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.AutorizacaoSaida, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.ApenasDadosDoAlunoEEncEdc, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.Moral, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.MostraConsentimentos, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.MostraEnquadramento, New Object() {}),
                                   Tuple.Create(PrePrint.Opcao.SimNao, New Object() {"Legenda em folha separada",
                                                                                         New Action(Of Boolean, PrePrintDTO)(Sub(x, ops) ops.LegendaFolhaSeparada = x),
                                                                                         True}))
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Callback given to PrePrint.Open, so it runs only after the user confirms the dialog. data
    ''' holds every option chosen there.
    ''' </summary>
    Private Sub StartPrinting(data As PrePrintDTO)
        Dim param As New DTOReport
        With param
            .PrePrintConfis = data
            ' The IP is read here on the click path and travels inside the DTO to the async task.
            .IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)
        End With

        ' The same param object reaches both the work step and the finish step.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf StartPrint, param, AddressOf FinishPrint, param)
    End Sub

    ''' <summary>
    ''' Work step of the async task. It gets everything it needs from param, which is why the IP and
    ''' dialog choices were packed into the DTO beforehand.
    ''' </summary>
    Private Sub StartPrint(param As DTOReport)

        Dim impResp As New InovarServices.EnsinoBasico.Impressao.EB017
        ' Takes the dictionary's values, not its keys, as the student ids.
        Dim alunosId As List(Of Integer) = param.MySession.Report.Matriculas.Values.ToList
        Dim turmaId As Integer = param.MySession.Report.FK_Turma

        If param.PrePrintConfis.TodosAlunos Then
            alunosId = New List(Of Integer)
        ElseIf alunosId.Count = 0 Then
            alunosId = {param.MySession.Report.FK_Aluno}.ToList()
        End If

        ' Several names differ between the two sides: TituloBoletimMatricula feeds
        ' BoletimNoTitulo, TextoBoletimRenovacao feeds Comentario, Moral feeds MostraMoral, and
        ' Formato feeds ContentType. Keep this mapping in mind when adding an option.
        Dim input As New InovarServices.EnsinoBasico.Impressao.EB017.Input With {.AlunosId = alunosId,
                                           .BoletimNoTitulo = param.PrePrintConfis.TituloBoletimMatricula,
                                           .Comentario = param.PrePrintConfis.TextoBoletimRenovacao,
                                           .ContentType = param.PrePrintConfis.Formato,
                                           .Id = Me.NomeReduzidoRelatorio,
                                           .MostraAnoSeguinte = param.PrePrintConfis.MostraAnoLectivoSeguinte,
                                           .TextoRodape = param.PrePrintConfis.TextoRodaPEBoletimRenovacao,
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
                                           .LegendaFolhaSeparada = param.PrePrintConfis.LegendaFolhaSeparada}
        ' The short and long names joined by one space form the view label given to the service
        ' alongside the IP and the user entity.
        Dim vista As String = Me.NomeReduzidoRelatorio & " " & Me.NomeExtensoRelatorio
        ' The service returns the whole output, which is added in a single AddPage call.
        AddPage(impResp.Print(input, param.IP, "InovarAlunos", vista, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User)))

    End Sub

    ''' <summary>
    ''' Finish step of the async task. It publishes with the format choices from the dialog under
    ''' the short report name, and keeps the returned bytes for the PDF property.
    ''' </summary>
    Private Sub FinishPrint(param As DTOReport)
        ' _send was set by Print(send) before the dialog opened.
        _pdf = PublishWithFileName(_send, param.PrePrintConfis, Me.NomeReduzidoRelatorio)
    End Sub
End Class
