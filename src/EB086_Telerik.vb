' Provides the print button for an annual report of hours taught per teacher, with one page per
' class. A click publishes a ClicouNumaImpressao message and opens the pre-print dialog. Its
' callback, StartPrinting, checks that a class is chosen and has PrintAsASync call GerarMapa for
' each chosen class. Only after that does it call PublishWithFileName, so every page is added
' before publishing. The send flag from the public Print overload is kept in _send and used at
' that final step.
Imports Relatorios.Alunos
Imports InovarMais.Reporting.Proxies.Models
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarMais.Core


Public Class EB086_Telerik
    Inherits ButtonTelerik
    Implements IAmReportButton

    Dim _fromMatriculas As Boolean
    Dim _send As Boolean = True

    Dim _pdf As Byte()

    Sub New()

        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB086")
        ButtonToolTip = "Relação de horas lecionadas pelos docentes - ANUAL"
        Me.SetActionToPrintClick(New System.Action(AddressOf Print))
    End Sub

    ''' <summary>
    ''' Every ReportDataNeeded value starts as False so the host gets a complete map. Only Turma and
    ''' Turmas are then marked as needed, because this report can run for one class or several.
    ''' </summary>
    Public ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get

            Dim data As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each name As ReportDataNeeded In System.Enum.GetValues(GetType(ReportDataNeeded))
                data(name) = False
            Next

            data(ReportDataNeeded.Turma) = True
            data(ReportDataNeeded.Turmas) = True

            Return data

        End Get
    End Property
    Public ReadOnly Property NiveisEnsino() As NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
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
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Stores the flag before starting the click flow, because _send is only used later, once the
    ''' dialog calls StartPrinting.
    ''' </summary>
    Public Sub [Print](ByVal send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub
    Private Sub Print()
        Bus.Publish(Of EnsinoBasico.Msg.ClicouNumaImpressao)(New EnsinoBasico.Msg.ClicouNumaImpressao(Me.SessionId))

        ' StartPrinting runs as the dialog's callback and receives the chosen output format in the
        ' DTO.
        PrePrint.Open(
            AddressOf StartPrinting,
            PrePrint.Opcao.PDF_Excel
            )
    End Sub

    Private Sub StartPrinting(dto As PrePrintDTO)


        Dim sh = SessionHelper.GetFromSession

        ' Rejects only when both sources are empty. With FK_Turma = 0 and no Turmas entries, a
        ' warning is shown and nothing is generated or published.
        If sh.Report.FK_Turma = 0 AndAlso sh.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        PrintAsASync(dto)
        Me.PublishWithFileName(_send, dto, NomeReduzidoRelatorio)

    End Sub

    Private Sub PrintAsASync(data As PrePrintDTO)

        Dim sh = SessionHelper.GetFromSession

        ' With zero or one entry in Turmas and FK_Turma set, only FK_Turma is used and Turmas is not read.
        If sh.Report.Turmas.Count > 1 OrElse sh.Report.FK_Turma = 0 Then
            ' For example, Turmas with keys 5 and 9 prints both classes and ignores FK_Turma.
            ' FK_Turma = 0 with one Turmas entry prints that entry. FK_Turma = 12 with one entry
            ' prints only class 12.
            For Each _pair In sh.Report.Turmas
                GerarMapa(_pair.Key, data.Formato)
            Next
        Else
            GerarMapa(sh.Report.FK_Turma, data.Formato)
        End If


    End Sub

    Private Sub GerarMapa(pkTurma As Integer, formato As InovarMais.Core.Shared.DownloadContentType)
        Dim isCEF As Boolean

        Dim serviceImp = New ImpressoesService
        Dim ds = serviceImp.ImprimirMapa086(pkTurma)

        ' A class with no rows returns without a warning and adds no page, so a multi-class run
        ' simply skips it.
        If ds.Rows.Count = 0 Then
            Exit Sub
        End If

        Dim App = ApplicationHelper.GetFromApplication

        Dim sh = SessionHelper.GetFromSession

        Dim list = ds.ToTypedList(Of EB086.Formula)

        Dim svc_t = New InovarServices.EnsinoBasico.TurmaService()
        Dim nomeTurma As String = svc_t.DaNomeTurmaParaImpressao(pkTurma, True)

        Dim _dicAnoTurma = New InovarServices.EnsinoBasico.TurmaServiceNovoLayout().VerificaAnoTurmaPelaTurma(pkTurma)
        ' The report is flagged as CEF from this class's CursoEFA entry in the year map.
        isCEF = _dicAnoTurma(NivelEnsino.CursoEFA)

        Using report = New EB086(New EB086.Construtor With {
                                 .AnoLetivo = sh.AnoLectivo.Texto,
                                 .isCEF = isCEF,
                                    .NomeTurma = nomeTurma
                                 })
            ' Month headers are fixed lowercase Portuguese names here, not read from the months
            ' table as EB087 does.
            Dim pre = New EB086.CabecalhoMes With {.Jan = "janeiro", .Fev = "fevereiro", .Mar = "março", .Abr = "abril", .Mai = "maio", .Jun = "junho", .Jul = "julho", .Ago = "agosto", .Setm = "setembro", .Out = "outubro", .Nov = "novembro", .Dez = "dezembro"}
            report.SetCabecalhoDaTabela(pre)
            ' Rows are sorted by Docente. The report is disposed when the Using block ends, right
            ' after AddPage.
            report.AddSource(list.OrderBy(Function(x) x.Docente))
            AddPage(report, formato, False)
        End Using

    End Sub

End Class
