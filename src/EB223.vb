' Exports a student database workbook for classes picked in a pre-print dialog that is limited to
' regular classes. PrintAll, the dialog's callback, stops with a warning when no class was chosen
' and otherwise runs the export on an ASyncTask. Its finish step delivers the workbook as
' BasedeDados.xlsx, either as a download or, when _send is False, as a bus message.
Imports Gizmox.WebGUI.Common
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core
Imports InovarMais.Core.Shared
Imports InovarServices
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico

Public Class EB223
    Inherits ButtonReport
    Implements IAmReportButton
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property
    ''' <summary>
    ''' Every ReportDataNeeded value maps to False, so no extra data is requested.
    ''' </summary>
    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim r As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                r(item) = False
            Next
            Return r
        End Get
    End Property
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property
    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return ButtonText
        End Get
    End Property
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub
    Public Sub New()
        MyBase.New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString, "EB223")
        ButtonToolTip = "Base de Dados"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Private Sub Print()

        Dim c As SessionHelper = SessionHelper.GetFromSession

        ' The only dialog option is class selection, configured to show regular classes only.
        Dim l As List(Of Tuple(Of PrePrint.Opcao, Object())) = {
            Tuple.Create(Of PrePrint.Opcao, Object())(PrePrint.Opcao.EscolheTurmas, {SeleccionarTurmas.Config.ApenasRegular})
            }.ToList

        PrePrint.Open(AddressOf PrintAll, l.ToArray)

    End Sub

    Private Sub PrintAll(conf As PrePrintDTO)


        ' Guards against both a missing and an empty selection before any work is started.
        If conf.TurmasEscolhidas Is Nothing OrElse Not conf.TurmasEscolhidas.Any Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Return
        End If

        ' Shared by both lambdas, so the finish step receives the bytes built by the start step.
        Dim file As Byte()
        Dim task As New ASyncTask(300, "", Nothing)
        task.Run(Sub() file = StartPrint(conf.TurmasEscolhidas),
            Sub() FinishPrint(file, "BasedeDados"))


    End Sub

    Private Function StartPrint(turmas As List(Of DTOTurmas)) As Byte()
        Return InovarServices.EnsinoBasico.AlunoService.GetByteListaAlunos(turmas)
    End Function


    ''' <summary>
    ''' The file name comes from the argument rather than NomeReduzidoRelatorio, so downloads and
    ''' bus messages both use the fixed name passed in by PrintAll.
    ''' </summary>
    Private Sub FinishPrint(file As Byte(), nomeAlternativoRelatorio As String)
        If _send Then
            SendFile(file, nomeAlternativoRelatorio & ".xlsx", [Shared].DownloadContentType.Excel)
        Else
            Bus.Publish(New Msg.ImprimeRelatorio(SessionId, file, nomeAlternativoRelatorio, ".xlsx", [Shared].DownloadContentType.Excel))
        End If
    End Sub

End Class
