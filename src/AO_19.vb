Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.UtilsNewLayout
Imports InovarServices.GLOBAL_

Imports Relatorios.Alunos.AN06
Imports InovarServices.EnsinoBasico.Impressao

Public Class AO_19
    Inherits ButtonTelerik_v2
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "AO19")
        ButtonToolTip = "Boletim/Renovação de Matrícula"

        SetActionToPrintClick(AddressOf Print)
    End Sub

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
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.EBasico}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim dict As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each i As Object In System.Enum.GetValues(GetType(ReportDataNeeded))
                dict(CInt(i)) = False
            Next

            dict(ReportDataNeeded.Aluno) = True

            Return dict
        End Get
    End Property
    Private Sub Print()
        Dim Session = SessionHelper.GetFromSession
        ' Printing stops when 0 is among the matrícula and student keys, so both must be selected.
        If UiExtensions.IsIn(0, {Session.Report.FK_Matricula, Session.Report.FK_Aluno}) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
            Return
        End If

        PrePrint.Open(AddressOf StartPrinting, PrePrint.Opcao.TituloRodapeBoletimRenovacao,
                      PrePrint.Opcao.TextoBoletimRenovacao,
                      PrePrint.Opcao.TituloBoletimMatricula,
                      PrePrint.Opcao.TodosAlunos,
                      PrePrint.Opcao.TituloParaObservacoes,
                      PrePrint.Opcao.DadosDoAnoLectivoSeguinte,
                      PrePrint.Opcao.PDF_DOC,
                      PrePrint.Opcao.ApenasDadosDoAlunoEEncEdc)
    End Sub
    Private Sub StartPrinting(data As PrePrintDTO)
        Dim param As New DTOReport
        param.PrePrintConfis = data
        ' The same DTOReport is handed to both callbacks, carrying the dialog choices from
        ' StartPrint to FinishPrint.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf StartPrint, param, AddressOf FinishPrint, param)
    End Sub
    Private Sub StartPrint(param As DTOReport)
        Dim impressao As New InovarServices.EnsinoBasico.Impressao.AO19()
        Dim alunosId As List(Of Integer) = param.MySession.Report.Matriculas.Values.ToList()
        Dim turmaid As Integer = param.MySession.Report.FK_Turma
        If param.PrePrintConfis.TodosAlunos = True Then
            alunosId = New List(Of Integer)
        ElseIf alunosId.Count = 0 Then
            alunosId = {param.MySession.Report.FK_Aluno}.ToList()
        End If

        ' Each dialog choice maps onto one Input field, and the button text becomes the report Id.
        ' The returned content is added to this control for FinishPrint to publish.
        AddContent(impressao.Print(New AO19.Input() With {.AlunosId = alunosId,
                                                          .BoletimNoTitulo = param.PrePrintConfis.TituloBoletimMatricula,
                                                          .Comentario = param.PrePrintConfis.TextoBoletimRenovacao,
                                                          .ContentType = param.PrePrintConfis.Formato,
                                                          .Id = Me.ButtonText,
                                                          .MostraAnoSeguinte = param.PrePrintConfis.MostraAnoLectivoSeguinte,
                                                          .TextoRodape = param.PrePrintConfis.TextoRodaPEBoletimRenovacao,
                                                          .TituloTextoRodape = param.PrePrintConfis.TituloParaObservacoes,
                                                          .TurmaId = turmaid,
                                                          .MudancaEscola = param.PrePrintConfis.MudancaDeEscola,
                                                          .ApenasDadosDoAlunoEEncEdc = param.PrePrintConfis.ApenasDadosDoAlunoEEncEdc}))
    End Sub

    Private Sub FinishPrint(param As DTOReport)
        ' Runs after StartPrint. It publishes with the send flag from Print(send) and the format
        ' settings from the dialog, and stores the result for the PDF property.
        _pdf = Publish(_send, param.PrePrintConfis)
    End Sub
End Class
