' Prints the EB100 report through the InovarServices EB100 printer, for one or more selected
' students or for a whole class. A click or Print(send) runs the parameterless Print, which checks
' that a student is selected and that the student's year is allowed, then opens PrePrint with a
' list of options. The dialog calls StartPrinting, which wraps the options and the caller IP in a
' DTOReport and starts an ASyncTask with it. StartPrint builds the service Input from those
' options and the session and adds the result as a page. FinishPrint then publishes the pages with
' the chosen format and extension into _pdf.
Imports Gizmox.WebGUI.Forms
Imports InovarServices
Imports InovarServices.EnsinoBasico
Imports System.IO
Imports InovarMais.Reporting.Shared
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Web.Extensions
Imports InovarMais.Core.Web.Extensions.UI
Imports System.Linq
Imports System.Collections.Generic
Imports System

Public Class EB100 : Inherits ButtonTelerik : Implements IAmReportButton : Implements IHaveDadosSensiveis

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB100")
        ButtonToolTip = "Boletim/Renovação de matricula (9º ano, CEFs e Vocacionais do 3º ciclo)"
        SetActionToPrintClick(AddressOf Print)
    End Sub

#Region "IAmReportButton"
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    ''' <summary>
    ''' Passed to PublishWithFileName in FinishPrint. It stays True for a plain click and is
    ''' overwritten only by Print(send).
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property
    Private _pdf As Byte()
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' The button declares these three teaching levels.
            Return {NivelEnsino.ProfissionalProgescolar, NivelEnsino.CursosEFA, NivelEnsino.Vocacionais}
        End Get
    End Property
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded member starts False; only Aluno is then set True.
            Dim _returnValue = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each itm In [Enum].GetValues(GetType(ReportDataNeeded))
                _returnValue(CType(itm, ReportDataNeeded)) = False
            Next
            'preencher aqui as necessidades
            _returnValue(ReportDataNeeded.Aluno) = True
            Return _returnValue
        End Get
    End Property
#End Region

    Private Sub Print()
        Dim s = SessionHelper.GetFromSession
        ' Stops with a warning when either the enrollment id or the student id in the session is
        ' 0.
        If UiExtensions.IsIn(0, {s.Report.FK_Matricula, s.Report.FK_Aluno}) Then MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno) : Exit Sub

        'valida se for de um aluno que não o 9º ano... que apenas imprimamos para o 9o ano e vocaacionais
        Dim f_ano = New MatriculaService().Get_FKAno(s.Report.FK_Matricula)
        ' True when the enrollment's year is one of these six vocational or pre-vocational years.
        Dim vocacional3For = f_ano.IsIn({Ano.Vocacional9o, Ano.PreVocacional1No, Ano.PreVocacional2No, Ano.Vocacional1No, Ano.Vocacional2No, Ano.Vocacional3No})
        ' Printing continues only for the 9th year, a year IsBetween CEF1 and CEF3, or a year from
        ' the vocational list. Any other year gets this warning and the dialog never opens.
        If f_ano <> Ano._9Ano AndAlso Not f_ano.IsBetween(Ano.CEF1, Ano.CEF3) AndAlso Not vocacional3For Then MyMsg.W("O relatório está apenas disponivel para o 9º ano, CEFs e Vocacionais do 3º ciclo.") : Exit Sub

        ' Each entry pairs a dialog option with extra arguments, and all are empty except the
        ' last. LegendaFolhaSeparada passes a label, an Action that writes the chosen Boolean into
        ' PrePrintDTO.LegendaFolhaSeparada, and True.
        Dim l As Tuple(Of PrePrint.Opcao, Object())() = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TituloRodapeBoletimRenovacao, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TextoBoletimRenovacao, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TituloBoletimMatricula, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TodosAlunos, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.TituloParaObservacoes, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.DadosDoAnoLectivoSeguinte, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ApenasDadosDoAlunoEEncEdc, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.AutorizacaoSaida, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.ComEnsinoArticulado, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.PDF_DOC, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.Moral, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraConsentimentos, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.MostraEnquadramento, {}),
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.LegendaFolhaSeparada, {"Legenda em folha separada", New Action(Of Boolean, PrePrintDTO)(Sub(x As Boolean, ops As PrePrintDTO) ops.LegendaFolhaSeparada = x), True})
        }
        ' The dialog calls StartPrinting with the filled PrePrintDTO.
        PrePrint.Open(AddressOf StartPrinting, l)
    End Sub

    Private Sub StartPrinting(data As PrePrintDTO)
        ' The caller IP is captured here, before the task starts, and is later passed to the
        ' service print call.
        Dim _data = New DTOReport With {.PrePrintConfis = data, .IP = General.GetCallerIP(Me)}
        Dim myTaks As New ASyncTask
        ' The same DTOReport goes to StartPrint and to FinishPrint. FinishPrint therefore reads
        ' the format and extension from the options the dialog returned.
        myTaks.Run(AddressOf StartPrint, _data, AddressOf FinishPrint, _data)
    End Sub
    Private Sub StartPrint(param As DTOReport)
        Dim oReport As New InovarServices.EnsinoBasico.Impressao.EB100
        Dim lstMatriculasId = param.MySession.Report.Matriculas.Values.ToList
        Dim turmaId = param.MySession.Report.FK_Turma

        If param.PrePrintConfis.TodosAlunos Then
            lstMatriculasId = New List(Of Integer)
        ElseIf lstMatriculasId.Count = 0 Then
            lstMatriculasId = {param.MySession.Report.FK_Aluno}.ToList
        End If
        ' Id joins the short and long names and is passed as the print call's fourth argument,
        ' while Input.Id gets only the short name.
        Dim Id = NomeReduzidoRelatorio & " " & NomeExtensoRelatorio
        ' Input fields mostly copy PrePrintDTO values one to one. The caller IP and the user
        ' entity from RGPD_Helper travel as extra arguments.
        AddPage(oReport.Print(New InovarServices.EnsinoBasico.Impressao.EB100.Input() With {
                                      .AlunosId = lstMatriculasId,
                                      .BoletimNoTitulo = param.PrePrintConfis.TituloBoletimMatricula,
                                      .Comentario = param.PrePrintConfis.TextoBoletimRenovacao,
                                      .ContentType = param.PrePrintConfis.Formato,
                                      .Id = NomeReduzidoRelatorio,
                                      .MostraAnoSeguinte = param.PrePrintConfis.MostraAnoLectivoSeguinte,
                                      .TextoRodape = param.PrePrintConfis.TextoRodaPEBoletimRenovacao,
                                      .TituloTextoRodape = param.PrePrintConfis.TituloParaObservacoes,
                                      .TurmaId = turmaId,
                                      .ApenasDadosDoAlunoEEncEdc = param.PrePrintConfis.ApenasDadosDoAlunoEEncEdc,
                                      .MostraAutorizacaoSaida = param.PrePrintConfis.MostraAutorizacaoSaida,
                                      .MostraAutorizacaoSaida_Acompanhado = param.PrePrintConfis.MostraAutorizacaoSaida_Acompanhado,
                                      .MostraAutorizacaoSaida_Furos = param.PrePrintConfis.MostraAutorizacaoSaida_Furos,
                                      .MostraAutorizacaoSaida_HoraAlmoco = param.PrePrintConfis.MostraAutorizacaoSaida_HoraAlmoco,
                                      .MostraAutorizacaoSaida_Intervalos = param.PrePrintConfis.MostraAutorizacaoSaida_Intervalos,
                                      .MostraAutorizacaoSaida_Livre = param.PrePrintConfis.MostraAutorizacaoSaida_Livre,
                                      .MostraAutorizacaoSaida_UltimoTempo = param.PrePrintConfis.MostraAutorizacaoSaida_UltimoTempo,
                                      .MostraEnsinoArticulado = param.PrePrintConfis.ComEnsinoArticulado,
                                      .MostraMoral = param.PrePrintConfis.Moral,
                                      .MostraConsentimentos = param.PrePrintConfis.MostraConsentimentos,
                                      .MostraEnquadramento = param.PrePrintConfis.MostraEnquadramento,
                                      .LegendaFolhaSeparada = param.PrePrintConfis.LegendaFolhaSeparada},
                                      param.IP, "LandaRia", Id, RGPD_Helper.GetEntidadeUtilizador(param.MySession.User)))
    End Sub
    Private Sub FinishPrint(param As DTOReport)
        ' Publishes the added pages using the dialog's format and extension with the short name as
        ' file name, and keeps the bytes for the PDF property.
        _pdf = PublishWithFileName(_send, param.PrePrintConfis.Formato, param.PrePrintConfis.Extensao, NomeReduzidoRelatorio, False)
    End Sub
End Class
