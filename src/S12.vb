' Defines a secondary-level report button that collects print options in a dialog and passes them
' to the S12 print service. Print(send) stores the send flag and opens
' JEscolhaNotasDisciplinasS12. The dialog's OnEscolheuOpcoes callback then runs Imprime with the
' chosen options. Imprime reads the class or enrolments already selected in the session, builds
' the service input, adds the returned page and publishes it, keeping the bytes in _pdf for the
' PDF property. NeededData and NiveisEnsino tell the caller which selections and which teaching
' level this button works with.
#Region " Imports "

Imports EnsinoBasico.ServicesUtils
Imports Relatorios.Alunos.Eb
Imports System.Drawing.Printing
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports InovarMais.Core.Web.Extensions.UI
#End Region

Public Class S12 : Inherits ButtonTelerik : Implements IAmReportButton, IHaveDadosSensiveis
    ''' <summary>
    ''' Starts True and is overwritten by Print(send). Imprime reads it later, when it publishes.
    ''' </summary>
    Private _send As Boolean = True
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim needed As New Dictionary(Of ReportDataNeeded, Boolean)
            ' Every ReportDataNeeded value is first set to False so the dictionary has one key per
            ' enum value; only Aluno and Turma are then switched on.
            For Each dataNeeded As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                needed(dataNeeded) = False
            Next
            needed(ReportDataNeeded.Aluno) = True
            needed(ReportDataNeeded.Turma) = True
            Return needed
        End Get
    End Property
    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' Only the secondary level is listed for this report.
            Return {InovarServices.EnsinoBasico.NivelEnsino.Secundario}
        End Get
    End Property

    Private _pdf As Byte()
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed on each read from the current ButtonText, which the constructor already
            ' built with the same helper.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' The flag must be stored before the dialog opens, because Imprime runs afterwards from the
    ''' dialog callback and reads _send at that point.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "S12")
        ButtonToolTip = "Boletim de renovação de matrícula"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Only shows the options dialog. Nothing is printed unless the dialog calls Imprime back
    ''' through OnEscolheuOpcoes.
    ''' </summary>
    Private Sub Print()
        Dim frm As New JEscolhaNotasDisciplinasS12
        frm.OnEscolheuOpcoes = AddressOf Imprime
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' The config argument supplies the exit-authorisation flags and the articulated-teaching flag;
    ''' the other arguments map directly onto fields of the service input.
    ''' </summary>
    Private Sub Imprime(notas As Boolean, disciplinas As Boolean, boletimNoTitulo As Boolean, todos As Boolean, emr As Boolean, Titulo As String, TextoRodape As String, word As Boolean, mostraAT As Boolean, tituloObs As String, disciplinasMatricula As Boolean, verTransferencia As Boolean, config As PrePrintDTO, mostraConsentimentos As Boolean, mostraEnquadramento As Boolean, legendaFolhaSeparada As Boolean)
        Dim session = SessionHelper.GetFromSession()
        Dim application = ApplicationHelper.GetFromApplication()

        ' The input is built before the selection checks, so an early exit below discards it and
        ' leaves _pdf holding the bytes of any earlier print. When word is set, the content type
        ' is Word and the extension further down is .docx; otherwise PDF and .pdf.
        Dim input As New InovarServices.EnsinoSecundario.Impressao.S12.Input With {.Id = NomeReduzidoRelatorio,
                                                                                   .BoletimNoTitulo = boletimNoTitulo,
                                                                                   .ComDisciplinas = disciplinas,
                                                                                   .Comentario = Titulo,
                                                                                   .ComNotas = notas,
                                                                                   .ContentType = If(word, InovarMais.Core.Shared.DownloadContentType.Word, InovarMais.Core.Shared.DownloadContentType.PDF),
                                                                                   .DisciplinasDaMatricula = disciplinasMatricula,
                                                                                   .MostraAnoTurma = mostraAT,
                                                                                   .MostraTransferencia = verTransferencia,
                                                                                   .MostraMoral = emr,
                                                                                   .TextoRodape = TextoRodape,
                                                                                   .TituloTextoRodape = tituloObs,
                                                                                   .TurmaId = session.Report.FK_Turma,
                                                                                   .MostraAutorizacaoSaida = config.MostraAutorizacaoSaida,
                                                                                   .MostraAutorizacaoSaida_Acompanhado = config.MostraAutorizacaoSaida_Acompanhado,
                                                                                   .MostraAutorizacaoSaida_Furos = config.MostraAutorizacaoSaida_Furos,
                                                                                   .MostraAutorizacaoSaida_HoraAlmoco = config.MostraAutorizacaoSaida_HoraAlmoco,
                                                                                   .MostraAutorizacaoSaida_Intervalos = config.MostraAutorizacaoSaida_Intervalos,
                                                                                   .MostraAutorizacaoSaida_Livre = config.MostraAutorizacaoSaida_Livre,
                                                                                   .MostraAutorizacaoSaida_UltimoTempo = config.MostraAutorizacaoSaida_UltimoTempo,
                                                                                   .MostraEnsinoArticulado = config.ComEnsinoArticulado,
                                                                                   .MostraConsentimentos = mostraConsentimentos,
                                                                                   .MostraEnquadramento = mostraEnquadramento,
                                                                                   .LegendaFolhaSeparada = legendaFolhaSeparada}

        If todos Then
            If session.Report.FK_Turma = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
                Exit Sub
            End If
        Else
            If session.Report.Matriculas.Count = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouOAluno)
                Exit Sub
            End If

            input.AlunosId = session.Report.Matriculas.Values.ToList()
        End If

        Dim service As New InovarServices.EnsinoSecundario.Impressao.S12
        Dim nomeRelatorio = String.Concat(NomeReduzidoRelatorio, " ", NomeExtensoRelatorio)

        ' The service receives the caller IP, a fixed application name, the short and long report
        ' names joined by a space, and the user's entity from RGPD_Helper. Its result is added as
        ' a page before publishing.
        AddPage(service.Print(input, Me.GetCallerIP(), "InovarAlunos", nomeRelatorio, RGPD_Helper.GetEntidadeUtilizador(session.User)))

        ' Whether the file is sent depends on the flag stored by Print(send). The returned bytes
        ' become the value of the PDF property.
        _pdf = PublishWithFileName(_send, input.ContentType, If(word, ".docx", ".pdf"), NomeReduzidoRelatorio, False)
    End Sub
End Class
