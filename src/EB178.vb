' Provides the "Cronograma (Apenas Disciplinas)" report button for the IAmReportButton framework.
' Print checks that classes are selected in the session report, then opens the pre-print dialog
' with PDF, DOC and Excel choices. The dialog's callback wraps the settings in a DTOReport and
' runs an ASyncTask: Generate asks the EB178 printing service for the page, and SendReport
' publishes it into _pdf using the shared _send flag.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Reporting
Imports InovarServices.EnsinoBasico

Public Class EB178
    Inherits ButtonTelerik
    Implements IAmReportButton


    ''' <summary>
    ''' Defaults to True and is overwritten by Print(send) before the dialog opens; SendReport reads
    ''' it when publishing.
    ''' </summary>
    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB178")
        ButtonToolTip = "Cronograma (Apenas Disciplinas)"

        Me.SetActionToPrintClick(AddressOf Print)
    End Sub


    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            Dim result As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each value As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result.Item(value) = False
            Next

            Return result
        End Get
    End Property

    Private Sub Print()

        ' With no classes selected there is nothing to list, so the user is warned and no dialog
        ' opens.
        If SessionHelper.GetFromSession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrePrint.Open(AddressOf Print, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub


    Private Sub Print(conf As PrePrintDTO)
        Dim data = New DTOReport With {.PrePrintConfis = conf}

        Dim task = New ASyncTask(300, "", Nothing)
        ' Generate receives the DTO, and SendReport is passed to the task together with conf to
        ' publish the added page.
        task.Run(AddressOf Generate, data, AddressOf SendReport, conf)
    End Sub

    Private Sub Generate(data As DTOReport)
        Dim service = New InovarServices.EnsinoBasico.Impressao.EB178()

        ' The session's selected classes and the CalculaContagemPelasHoras setting are read
        ' through the DTO, and the chosen format is passed as ContentType.
        AddPage(service.Listar(New InovarServices.EnsinoBasico.Impressao.EB178.Input With {
                               .ContentType = data.PrePrintConfis.Formato,
                               .Id = NomeReduzidoRelatorio,
                               .TurmasId = data.MySession.Report.Turmas.Keys,
                               .CalculaContagemPelasHoras = data.MyApp.Config.CalculaContagemPelasHoras}))

    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' Stores the published bytes so that the PDF property returns them.
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub
End Class
