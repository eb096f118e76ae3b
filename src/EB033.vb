' Two report buttons, one for summaries per teacher and one for daily summaries, that validate the
' session selection, open PrePrint for dates and options, then build a page in a background task
' and publish it. In each, the public Print(send) stores the send flag and runs the parameterless
' Print, whose validation decides whether PrePrint opens with the options overload of Print as its
' callback. That overload publishes the click message and hands Generate and SendReport to an
' ASyncTask. Generate resolves the class ids, calls the matching Impressao service and adds the
' result with AddPage. SendReport calls Publish and keeps the bytes for the PDF property.
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.DbObjects
Imports InovarMais.Core.Exceptions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices.DTOs
Imports InovarServices.EnsinoBasico
Imports InovarServices.EnsinoBasico.Impressao

''' <summary>
''' Summaries per teacher: the selection needs a teacher, and the classes come either from FK_Turma
''' or from all of the teacher's active classes.
''' </summary>
Public Class EB033
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB033")
        ButtonToolTip = "Sumários Por Docente"
        SetActionToPrintClick(AddressOf Print)
    End Sub


    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf As Byte()
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Overloads ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A fresh dictionary on each read, with every ReportDataNeeded value False except
            ' Turma and Professor.
            Dim _needed As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each f In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(f) = False
            Next

            _needed(ReportDataNeeded.Turma) = True
            _needed(ReportDataNeeded.Professor) = True

            Return _needed
        End Get
    End Property

    Public Overloads ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Private Sub Print()


        If BadDataOn() = False Then
            PrePrint.Open(AddressOf Print, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.TodasTurmas, PrePrint.Opcao.MostraDataImpressao)
        End If
    End Sub

    Private Function BadDataOn() As Boolean
        Dim UserSession As SessionHelper = SessionHelper.GetFromSession()
        ' Checks stop at the first failure and show a single warning: a joint class selection
        ' first, then a missing teacher. The class itself is not checked here.
        If UserSession.Report.Reporting_Aula_Conjunta Then
            MyMsg.W("Selecione abaixo uma das turmas que constitui a aula conjunta.")
            Return True
        ElseIf UserSession.Report.FK_Professor = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente)
            Return True
        End If
        Return False
    End Function

    Private Sub Print(conf As PrePrintDTO)
        ' Published only here, after PrePrint hands back the options, so a failed validation sends
        ' no click message.
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim pageData As New DTOReport With {.PrePrintConfis = conf}

        Call New ASyncTask(300, "", Nothing).Run(AddressOf Generate, pageData, AddressOf SendReport, conf)

    End Sub

    Private Sub Generate(data As DTOReport)
        Dim srv As New InovarServices.EnsinoBasico.Impressao.EB033
        Dim turmasIds As New List(Of Integer)

        ' When all classes are chosen, the ids are the PK_Turma values of the teacher's active
        ' classes for the school year (AnoLectivo.Inteiro); otherwise the single FK_Turma is used.
        If data.PrePrintConfis.TodosTurmas Then
            Dim lst = New InovarServices.EnsinoBasico.ProfessorService().DaListaTurmasProfessorActivo(data.MySession.Report.FK_Professor, data.MySession.AnoLectivo.Inteiro)
            turmasIds = (From t In lst Select t.PK_Turma).ToList()
        Else
            turmasIds.Add(data.MySession.Report.FK_Turma)
        End If

        ' The report builder carries the report id and the print-date flag. srv.Listar receives it
        ' together with the input, and its result is added with AddPage.
        Dim relatorio = New Relatorios.Alunos.EB033.Construtor With {.IDRelatorio = NomeReduzidoRelatorio, .MostraDataImpressao = data.PrePrintConfis.MostraDataImpressao}

        Me.AddPage(srv.Listar(New InovarServices.EnsinoBasico.Impressao.EB033.Input With {
                                  .Begin = data.PrePrintConfis.DataInicio,
                                  .Finish = data.PrePrintConfis.DataTermo,
                                  .ContentType = data.PrePrintConfis.Formato,
                                  .Id = NomeReduzidoRelatorio,
                                  .ClassesId = turmasIds,
                                  .ProfId = data.MySession.Report.FK_Professor,
                                  .SchoolYear = data.MySession.AnoLectivo.Texto,
                                  .Config = New InovarServices.EnsinoBasico.Impressao.EB033.Input.Configs With {
                                       .ShowIntervalClock = data.PrePrintConfis.HoraInicioHoraTermo,
                                       .ShowProcess = data.MyApp.Config.NumPautaTurmaProcesso
                                  }
                              },
                              relatorio)
                       )
    End Sub
    Private Sub SendReport(conf As PrePrintDTO)
        ' Publish receives no report object here, only the send flag, the options and the name.
        Me._pdf = Publish(_send, conf, NomeReduzidoRelatorio)
    End Sub

    Public Overloads ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
End Class

''' <summary>
''' Daily summaries: the selection needs one or more classes, taken from FK_Turma or from the Turmas
''' collection.
''' </summary>
Public Class EB034
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB034")
        ButtonToolTip = "Sumários Diário"
        SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Overloads ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public Overloads ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, ButtonText)
        End Get
    End Property

    Private _send As Boolean = True
    Private _pdf As Byte()

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Print()
    End Sub

    Public Overloads ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' A fresh dictionary on each read, with only Turma and Turmas turned on.
            Dim _needed As New Dictionary(Of ReportDataNeeded, Boolean)

            For Each f In [Enum].GetValues(GetType(ReportDataNeeded))
                _needed(f) = False
            Next

            _needed(ReportDataNeeded.Turma) = True
            _needed(ReportDataNeeded.Turmas) = True

            Return _needed
        End Get
    End Property

    Public Overloads ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New InovarServices.EnsinoBasico.NivelEnsino() {}
        End Get
    End Property

    Private Sub Print()
        Dim UserSession As SessionHelper = SessionHelper.GetFromSession()
        ' Rejects only when neither a single class nor any entry in Turmas is selected; either one
        ' is enough to open PrePrint.
        If UserSession.Report.FK_Turma = 0 AndAlso UserSession.Report.Turmas.Count = 0 Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouATurma)
            Exit Sub
        End If

        ' No all-classes option is offered; Generate takes the classes from FK_Turma or Turmas.
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Tempo_Horas, PrePrint.Opcao.MostraDataImpressao)
    End Sub

    Private Sub Print(conf As PrePrintDTO)
        Bus.Publish(New Msg.ClicouNumaImpressao(Me.SessionId))

        Dim pageData As New DTOReport With {.PrePrintConfis = conf}

        Call New ASyncTask(300, "", Nothing).Run(AddressOf Generate, pageData, AddressOf SendReport, conf)
    End Sub

    Private Sub Generate(data As DTOReport)
        Dim srv As New InovarServices.EnsinoBasico.Impressao.EB034
        Dim lst As New List(Of Integer)

        ' The class list is used when it holds two or more entries or when FK_Turma is not set;
        ' otherwise FK_Turma is used instead. For example, Turmas with keys 7 and 9 gives ClassesId {7, 9},
        ' while Turmas holding only key 7 with FK_Turma set gives ClassesId {FK_Turma}.
        If data.MySession.Report.Turmas.Count > 1 OrElse data.MySession.Report.FK_Turma = 0 Then
            lst.AddRange(data.MySession.Report.Turmas.Keys)
        Else
            lst.Add(data.MySession.Report.FK_Turma)
        End If

        ' Here IDRelatorio comes from ButtonText rather than NomeReduzidoRelatorio, and the
        ' builder also gets the school's print name.
        Dim relatorio = New Relatorios.Alunos.EB034.Construtor With {.IDRelatorio = ButtonText, .Escola = data.MyApp.Escola.NomeImpressao, .MostraDataImpressao = data.PrePrintConfis.MostraDataImpressao}

        ' The service input carries the chosen class ids, date range, format and config flags; the
        ' listed result is added as a page together with the builder.
        Me.AddPage(srv.Listar(New InovarServices.EnsinoBasico.Impressao.EB034.Input With {
                                  .Begin = data.PrePrintConfis.DataInicio,
                                  .Finish = data.PrePrintConfis.DataTermo,
                                  .ContentType = data.PrePrintConfis.Formato,
                                  .Id = NomeReduzidoRelatorio,
                                  .ClassesId = lst,
                                  .SchoolYear = data.MySession.AnoLectivo.Texto,
                                  .Config = New InovarServices.EnsinoBasico.Impressao.EB034.Input.Configs With {
                                        .ShowIntervalClock = data.PrePrintConfis.HoraInicioHoraTermo,
                                        .ShowProcess = data.MyApp.Config.NumPautaTurmaProcesso
                                        }
                               },
                               relatorio))
    End Sub


    Private Sub SendReport(conf As PrePrintDTO)
        Me._pdf = Publish(_send, conf, NomeReduzidoRelatorio)
    End Sub

    Public Overloads ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
End Class
