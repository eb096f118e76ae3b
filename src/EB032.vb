''' <summary>
''' Report button for summaries per discipline: it checks the session's class and discipline
''' selection, asks for print options, then builds the report in a background task and publishes it.
''' Print(send) stores the send flag and runs the parameterless Print. That method validates through
''' BadDataOn and opens PrePrint with the options overload of Print as its callback. That overload
''' hands Generate and SendReport to an ASyncTask. Generate stores the report in the relatorio field
''' and SendReport reads it, so SendReport depends on Generate having run first.
''' </summary>
Public Class EB032
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed to PublishWithFileName as its send flag; it starts True and keeps whatever value
    ''' Print(send) last set.
    ''' </summary>
    Private _send As Boolean = True
    Private relatorio As Relatorios.Alunos.EB032
    Private _pdf As Byte()

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB032")
        ButtonToolTip = "Sumários Por Disciplina"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed on each read from the type name and ButtonText; used both as the report
            ' Id and as the published file name.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Public Overloads ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Overloads ReadOnly Property NeededData As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A new dictionary is built on each read: every ReportDataNeeded value is set to
            ' False, then only Turma and Disciplina are turned on.
            Dim _needed As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)

            For Each f In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(f) = False
            Next

            _needed(ReportDataNeeded.Turma) = True
            _needed(ReportDataNeeded.Disciplina) = True

            Return _needed
        End Get
    End Property

    Public Overloads ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Private Sub Print()

        ' Published before validation, so the message is sent even when BadDataOn rejects the
        ' selection.
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        If BadDataOn() = False Then
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.MostraDataImpressao)
        End If
    End Sub

    Private Function BadDataOn() As Boolean
        Dim MsgErro As String = ""

        Dim UserSession As SessionHelper = SessionHelper.GetFromSession()
        ' A joint class selection gets only the joint-class message and skips the other checks;
        ' otherwise both missing selections are collected, joined by CR LF, so one warning can
        ' list both.
        If UserSession.Report.Reporting_Aula_Conjunta Then
            MsgErro = "Selecione abaixo uma das turmas que constitui a aula conjunta."
        Else
            ' A discipline counts as chosen if FK_Disciplina is set or GetDisciplinas has entries.
            If UserSession.Report.FK_Disciplina = 0 AndAlso UserSession.Report.GetDisciplinas.Count = 0 Then
                MsgErro += "Não selecionou a Disciplina." & Chr(13) & Chr(10)
            End If

            If UserSession.Report.FK_Turma = 0 Then
                MsgErro += "Não selecionou a Turma."
            End If
        End If

        If MsgErro = "" Then
            Return False
        Else
            MyMsg.W(MsgErro)
            Return True
        End If
    End Function

    Private Sub Print(conf As PrePrintDTO)

        Dim pageData As New DTOReport With {.PrePrintConfis = conf}

        Call New ASyncTask(300, "", Nothing).Run(AddressOf Generate, pageData, AddressOf SendReport, conf)
    End Sub

    Private Sub Generate(data As DTOReport)
        Dim srv As New InovarServices.EnsinoBasico.Impressao.EB032

        ' Disciplines are the ids from GetDisciplinas, and DefaultIfEmpty falls back to the single
        ' FK_Disciplina when that list is empty; for example, no listed disciplines with
        ' FK_Disciplina 12 gives {12}. Dates, format and the clock-interval flag come from the
        ' PrePrint options, and ShowProcess comes from the application config.
        relatorio = srv.Listar(New InovarServices.EnsinoBasico.Impressao.EB032.Input With {
                                   .Begin = data.PrePrintConfis.DataInicio,
                                   .Finish = data.PrePrintConfis.DataTermo,
                                   .ContentType = data.PrePrintConfis.Formato,
                                   .Id = NomeReduzidoRelatorio,
                                   .ClassId = data.MySession.Report.FK_Turma,
                                   .SchoolYear = data.MySession.AnoLectivo.Texto,
                                   .Config = New InovarServices.EnsinoBasico.Impressao.EB032.Input.Configs With {
                                        .ShowIntervalClock = data.PrePrintConfis.HoraInicioHoraTermo,
                                        .ShowProcess = data.MyApp.Config.NumPautaTurmaProcesso
                                   },
                                   .Disciplines = (From x As SessionHelperReport.DadosDisciplina In data.MySession.Report.GetDisciplinas Select x.DisciplinaId).DefaultIfEmpty(data.MySession.Report.FK_Disciplina),
                                   .MostraDataImpressao = data.PrePrintConfis.MostraDataImpressao
                               })
    End Sub

    Private Sub SendReport(conf As PrePrintDTO)
        ' Format and extension come from the PrePrint options and the file name from
        ' NomeReduzidoRelatorio; the returned bytes become the PDF property value.
        Me._pdf = PublishWithFileName(relatorio, _send, conf.Formato, conf.Extensao, NomeReduzidoRelatorio)
    End Sub
End Class
