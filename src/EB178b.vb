' Builds the "Cronograma" report for the class selected in the session, optionally limited to one
' subject. A button click or the interface Print(send) enters the parameterless Print, which
' requires a selected class and opens the PrePrint dialog. The dialog calls back Print(conf),
' which requires a subject unless all subjects were chosen. It then runs Generate and SendReport
' through ASyncTask. Generate asks the EB178b printing service for the page, and SendReport
' publishes the result into _pdf, which the PDF property exposes.
Imports InovarServices.DALDTOs
Imports InovarServices.EnsinoBasico

Public Class EB178b
    Inherits EnsinoBasico.ButtonTelerik
    Implements IAmReportButton

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ' The label comes from PrintHelper, given this object's ToString and the report code;
        ' NomeReduzidoRelatorio later runs the same helper again on ButtonText.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB178b")
        Me.ButtonToolTip = "Cronograma"

        ' A click enters the parameterless Print, which starts the dialog-then-generate flow.
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    ''' <summary>
    ''' Entry point through IAmReportButton. The send flag is stored in _send and only read when
    ''' SendReport publishes, because generation and publishing happen after the dialog and the
    ''' background task.
    ''' </summary>
    Public Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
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
            Dim result = New Dictionary(Of ReportDataNeeded, Boolean)

            ' Every ReportDataNeeded value is mapped to False, so this report asks for no extra
            ' data up front.
            For Each DV As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                result(DV) = False
            Next

            Return result
        End Get
    End Property

    Private Sub Print()
        Dim s As SessionHelper = SessionHelper.GetFromSession() 'conexão na sessão, ir buscar o valor a sessão

        ' Only the class is required here. The subject is checked after the dialog, since the
        ' report may cover all subjects of the class.
        If s.Report.FK_Turma = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If
        ' AddressOf Print binds here to the overload that takes a PrePrintDTO, which the dialog
        ' calls back with the chosen options: all subjects of the class, and PDF, DOC or Excel
        ' output.
        PrePrint.Open(AddressOf Print, New PrePrint.Opcao() {PrePrint.Opcao.TodasDisciplinas, PrePrint.Opcao.PDF_DOC_Excel})
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        ' A subject is needed only when the user did not ask for all subjects of the class.
        If conf.TodasDisciplinasDaTurma = False Then
            If SessionHelper.GetFromSession.Report.FK_Disciplina = 0 Then
                MyMsg.W(MyMsg.MyWarnings.NaoSelecionouADisciplina)
                Exit Sub
            End If
        End If


        Dim data = New DTOReport With {
            .PrePrintConfis = conf
        }
        ' Generate receives data, and SendReport then receives the same conf to publish the pages
        ' Generate added.
        Call New ASyncTask(300, "", Nothing).Run(AddressOf Generate, data, AddressOf SendReport, conf)
    End Sub

    Private Sub Generate(data As DTOReport)

        Dim ReposReportService = New InovarServices.EnsinoBasico.Impressao.EB178b

        ' The service's Listar result becomes the page. The class, subject and option group come
        ' from the session's report selection, the format from the dialog, and the hour-based
        ' counting flag from the application config.
        AddPage(
            ReposReportService.Listar(
                New InovarServices.EnsinoBasico.Impressao.EB178b.Input With {
                    .ContentType = data.PrePrintConfis.Formato,
                    .Id = NomeReduzidoRelatorio,
                    .Config_TodasAsDisciplinasDaTurma = data.PrePrintConfis.TodasDisciplinasDaTurma,
                    .DisciplinaId = data.MySession.Report.FK_Disciplina,
                    .GrupoOpcaoDisciplinarId = data.MySession.Report.FK_GrupoOpcaoDisciplinar,
                    .TurmaId = data.MySession.Report.FK_Turma,
                    .CalculaContagemPelasHoras = data.MyApp.Config.CalculaContagemPelasHoras
                }
           )
       )
    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' The published bytes are kept so that PDF can return them; until a print completes, PDF
        ' returns Nothing.
        _pdf = PublishWithFileName(_send, conf, NomeReduzidoRelatorio)
    End Sub
End Class
