Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao
Imports i9.Services.Certificacao

Public Class EB007
    Inherits ButtonTelerik
    Implements IAmReportButton
    Implements IHaveDadosSensiveis

    Dim _send As Boolean = True

    Public Sub New()
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB007")
        Me.ButtonToolTip = "Boletim de Renovação de Matricula (Pré ao 3º nivel)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {
                InovarServices.EnsinoBasico.NivelEnsino.Creche,
                InovarServices.EnsinoBasico.NivelEnsino.Pre
            }
        End Get
    End Property


    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim lst As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each x In System.Enum.GetValues(GetType(ReportDataNeeded))
                lst(CType(x, ReportDataNeeded)) = False
            Next
            lst.Item(ReportDataNeeded.Aluno) = True
            Return lst
        End Get
    End Property

    Private Sub Print()
        Dim sess = SessionHelper.GetFromSession()
        Dim app = ApplicationHelper.GetFromApplication()
        If UiExtensions.IsIn(0, sess.Report.FK_Matricula, sess.Report.FK_Aluno) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        Else
            If (New MatriculaService).Get_FKAno(sess.Report.FK_Matricula) > 7 Then
                MyMsg.W("O relatório está apenas disponível do PRE ao 3º nivel.")
                Return
            End If
        End If
        Dim printOptions = {
            Tuple.Create(PrePrint.Opcao.TituloRodapeBoletimRenovacao, New Object() {}),
            Tuple.Create(PrePrint.Opcao.TextoBoletimRenovacao, New Object() {}),
            Tuple.Create(PrePrint.Opcao.TituloBoletimMatricula, New Object() {}),
            Tuple.Create(PrePrint.Opcao.TodosAlunos, New Object() {}),
            Tuple.Create(PrePrint.Opcao.MudancaEscola, New Object() {}),
            Tuple.Create(PrePrint.Opcao.TituloParaObservacoes, New Object() {}),
            Tuple.Create(PrePrint.Opcao.Moral, New Object() {}),
            Tuple.Create(PrePrint.Opcao.PDF_DOC, New Object() {}),
            Tuple.Create(PrePrint.Opcao.ApenasDadosDoAlunoEEncEdc, New Object() {}),
            Tuple.Create(PrePrint.Opcao.AutorizacaoSaida, New Object() {}),
            Tuple.Create(PrePrint.Opcao.MostraConsentimentos, New Object() {}),
            Tuple.Create(PrePrint.Opcao.MostraEnquadramento, New Object() {}),
            Tuple.Create(PrePrint.Opcao.LegendaFolhaSeparada, New Object() {"Legenda em folha separada", New Action(Of Boolean, PrePrintDTO)(Sub(x, ops) ops.LegendaFolhaSeparada = x), True})
        }.ToList()
        If app.Escola.NIF = "503378186" Then
            printOptions.Add(Tuple.Create(PrePrint.Opcao.MostraAECs, New Object() {}))
        End If
        PrePrint.Open(Sub(data) StartPrinting(data), printOptions.ToArray)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        Dim param As New DTOReport() With {.PrePrintConfis = data}
        param.IP = InovarMais.Core.Web.Extensions.UI.General.GetCallerIP(Me)

        Dim ast As New ASyncTask(300)
        ast.Run(Sub(a0 As DTOReport) StartPrint(a0), param, Sub(a0 As DTOReport) FinishPrint(a0), param)

    End Sub
    Private Sub StartPrint(param As DTOReport)
        Dim print As New InovarServices.EnsinoBasico.Impressao.EB007()
        Dim matriculaIds = param.MySession.Report.Matriculas.Values.ToList
        Dim turmaId = param.MySession.Report.FK_Turma
        If param.PrePrintConfis.TodosAlunos Then
            matriculaIds = New List(Of Integer)
        ElseIf matriculaIds.Count = 0 Then
            matriculaIds = New List(Of Integer) From {param.MySession.Report.FK_Aluno}
        End If

        Dim input As New InovarServices.EnsinoBasico.Impressao.EB007.Input() With {
            .AlunosId = matriculaIds,
            .BoletimNoTitulo = param.PrePrintConfis.TituloBoletimMatricula,
            .Comentario = param.PrePrintConfis.TextoBoletimRenovacao,
            .ContentType = param.PrePrintConfis.Formato,
            .Id = NomeReduzidoRelatorio,
            .MostraMoral = param.PrePrintConfis.Moral,
            .TextoRodape = param.PrePrintConfis.TextoRodaPEBoletimRenovacao,
            .TituloTextoRodape = param.PrePrintConfis.TituloParaObservacoes,
            .TurmaId = turmaId,
            .MudarEscola = param.PrePrintConfis.MudancaDeEscola,
            .ApenasDadosDoAlunoEEncEdc = param.PrePrintConfis.ApenasDadosDoAlunoEEncEdc,
            .MostraAutorizacaoSaida = param.PrePrintConfis.MostraAutorizacaoSaida,
            .MostraAutorizacaoSaida_Acompanhado = param.PrePrintConfis.MostraAutorizacaoSaida_Acompanhado,
            .MostraAutorizacaoSaida_Furos = param.PrePrintConfis.MostraAutorizacaoSaida_Furos,
            .MostraAutorizacaoSaida_HoraAlmoco = param.PrePrintConfis.MostraAutorizacaoSaida_HoraAlmoco,
            .MostraAutorizacaoSaida_Intervalos = param.PrePrintConfis.MostraAutorizacaoSaida_Intervalos,
            .MostraAutorizacaoSaida_Livre = param.PrePrintConfis.MostraAutorizacaoSaida_Livre,
            .MostraAutorizacaoSaida_UltimoTempo = param.PrePrintConfis.MostraAutorizacaoSaida_UltimoTempo,
            .MostraAEC = param.PrePrintConfis.ComAECs,
            .MostraConsentimentos = param.PrePrintConfis.MostraConsentimentos,
            .MostraEnquadramento = param.PrePrintConfis.MostraEnquadramento,
            .LegendaFolhaSeparada = param.PrePrintConfis.LegendaFolhaSeparada
                }

        Dim accao = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        Dim fileContent = print.Print(input, param.IP, "InovarAlunos", accao, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User))
        AddPage(fileContent)
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        Me._pdf = PublishWithFileName(Me._send, param.PrePrintConfis, NomeReduzidoRelatorio)
    End Sub


End Class
