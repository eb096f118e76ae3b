' Collects class and period or moment choices through a pre-print dialog, then builds an Excel
' report in a background task and either downloads it or publishes it on the bus. The output is
' one workbook or a zip of files, depending on the dialog's answer. Print(send) stores the
' delivery mode in _send before the dialog opens, and the finish callbacks read it later.
' Intercalares decides which moment option the dialog offers and which chosen moment PrintAll
' reads.
Imports InovarServices.EnsinoBasico

Public Class EB220
    Inherits ButtonReport
    Implements IAmReportButton
    Private _pdf() As Byte
    ''' <summary>
    ''' Defaults to True, so a plain button click downloads the file. Once Print(send) sets it to
    ''' False, it stays False for later clicks.
    ''' </summary>
    Private _send As Boolean = True
    Public Property Intercalares As Boolean = False

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB220")
        ButtonToolTip = "Pauta de domínios e parâmetros (exportação para excel)"
        SetActionToPrintClick(AddressOf Me.Print)
    End Sub

    Private Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Private Sub Print()
        Dim S = SessionHelper.GetFromSession
        Dim cfg = {
            Tuple.Create(PrePrint.Opcao.EscolheTurmas, CType({SeleccionarTurmas.Config.ApenasRegular}, Object()))
        }.ToList
        ' Schools that use semesters get a moment picker, interim or regular according to
        ' Intercalares. Other schools get a period picker with no arguments.
        If Vars.SingularCases.EscolaUsaSemestres(S.AnoLectivo.Inteiro) Then
            If Intercalares Then
                cfg.Add(Tuple.Create(PrePrint.Opcao.MomentosIntercalares, CType({True}, Object())))
            Else
                cfg.Add(Tuple.Create(PrePrint.Opcao.Momentos, CType({True}, Object())))
            End If
        Else
            cfg.Add(Tuple.Create(PrePrint.Opcao.Periodo, CType({}, Object())))
        End If
        ' The action copies the yes/no answer into ExcelFicheiroUnico, which PrintAll uses to
        ' choose between a single workbook and a zip.
        cfg.Add(Tuple.Create(PrePrint.Opcao.SimNao, CType({"Gerar num só ficheiro", New Action(Of Boolean, PrePrintDTO)(Sub(x, opcoes) opcoes.ExcelFicheiroUnico = x), True}, Object())))
        PrePrint.Open(AddressOf PrintAll, cfg.ToArray)
    End Sub
    Private Sub PrintAll(conf As PrePrintDTO)
        If conf.TurmasEscolhidas Is Nothing OrElse Not conf.TurmasEscolhidas.Any Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' A chosen moment overrides the period and clears the interim flag. For example, with
        ' Intercalares True and an interim moment whose Id is 7, periodo becomes 7 and
        ' momentoIntercalar becomes False. With no moment chosen, conf.Periodo is used and
        ' momentoIntercalar stays equal to Intercalares.
        Dim periodo As Integer = conf.Periodo
        Dim md = If(Intercalares, conf.MomentoIntercalar, conf.Momento)
        Dim momentoIntercalar As Boolean = Intercalares
        If md IsNot Nothing Then
            periodo = md.Id
            momentoIntercalar = False
        End If
        Dim resultado() As Byte = Nothing
        ' The first lambda fills resultado and the second lambda reads it. That shared local is
        ' the only path the bytes take from the build step to the delivery step.
        With New ASyncTask(300)
            If conf.ExcelFicheiroUnico Then
                .Run(Sub() resultado = StartPrint(conf.TurmasEscolhidas, periodo, momentoIntercalar), Sub() FinishPrint(resultado))
            Else
                .Run(Sub() resultado = StartPrint_Zip(conf.TurmasEscolhidas, periodo, momentoIntercalar), Sub() FinishPrintZip(resultado))
            End If
        End With
    End Sub

    Private Sub FinishPrintZip(file As Byte())
        If _send Then
            ' The zip is sent as an octet stream, with the button text as the file name.
            SendFile(file, NomeReduzidoRelatorio & ".zip", InovarMais.Core.Shared.DownloadContentType.Octectstream)
        Else
            Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, file, NomeReduzidoRelatorio, ".zip", InovarMais.Core.Shared.DownloadContentType.Octectstream))
        End If
    End Sub

    Private Function StartPrint_Zip(turmas As List(Of InovarServices.DALDTOs.DTOTurmas), periodoOuIdMomento As Integer, usaIntercalares As Boolean) As Byte()

        Return PautaParametrosDominiosExcel.GetByTurmasAsZip(turmas, periodoOuIdMomento, usaIntercalares)
    End Function

    Private Sub FinishPrint(file As Byte())
        If _send Then
            SendFile(file, NomeReduzidoRelatorio & ".xlsx", InovarMais.Core.Shared.DownloadContentType.Excel)
        Else
            Bus.Publish(Of Msg.ImprimeRelatorio)(New Msg.ImprimeRelatorio(SessionId, file, NomeReduzidoRelatorio, ".xlsx", InovarMais.Core.Shared.DownloadContentType.Excel))
        End If
    End Sub

    Private Function StartPrint(turmas As List(Of InovarServices.DALDTOs.DTOTurmas), periodoOuIdMomento As Integer, usaIntercalares As Boolean) As Byte()
        Return PautaParametrosDominiosExcel.GetAllFlattenExcel(turmas, periodoOuIdMomento, usaIntercalares)
    End Function

    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, and values added to the enum are included
    ''' automatically.
    ''' </summary>
    ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim d = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each key As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                d(key) = False
            Next
            Return d
        End Get
    End Property

    ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {NivelEnsino.PreEscolar, NivelEnsino.Fund1, NivelEnsino.Fund2, NivelEnsino.Fund3, NivelEnsino.Secundario, NivelEnsino.AECPrimeiroCiclo, NivelEnsino.AECSegundoCiclo}
        End Get
    End Property

    ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' The button text doubles as the base file name for downloads and bus messages.
            Return ButtonText
        End Get
    End Property

    ''' <summary>
    ''' Always Nothing, because the output is delivered through the finish callbacks instead.
    ''' </summary>
    ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return Nothing
        End Get
    End Property
End Class
