' Prints a weekly timetable for one or more teachers as a report button. A click publishes a click
' message and checks that the session selects a teacher or a set of teachers. It then opens the
' pre-print dialog, which calls back the overload taking a PrePrintDTO. That overload fixes the
' timetable date in the session and starts an asynchronous task. In that task, StartASyncPrint
' adds one page per teacher, optionally with colleagues from the same disciplinary groups, and
' ShowFinalStream publishes the pages and keeps the bytes in PDF.
Imports InovarMais.Reporting
Imports Relatorios.Common
Imports InovarDal
Imports InovarMais.Core.Extensions.Data
Imports sd = InovarServices.EnsinoBasico
Imports sp = InovarServices.GLOBAL_
Imports imp = InovarServices.EnsinoBasico.Impressao

Public Class EB067_Professor
    Inherits ButtonTelerik
    Implements IAmReportButton

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB067P")
        ButtonToolTip = "Horário Professor"

        SetActionToPrintClick(AddressOf Print)
    End Sub

    ''' <summary>
    ''' Passed to PublishWithFileName in ShowFinalStream; it keeps the last value given by
    ''' Print(send), and is True until that is called.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the bytes returned by the last publish; Nothing until ShowFinalStream has run.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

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
    ''' Lets callers drive the button from code: stores the send flag, then runs the same flow as a
    ''' click.
    ''' </summary>
    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        _send = send
        Me.Print()
    End Sub

    Public ReadOnly Property NiveisEnsino As sd.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded value is mapped to False and then only Professor is set True,
            ' so the dictionary has one entry per enum value and flags just the teacher.
            Dim l = New Dictionary(Of ReportDataNeeded, Boolean)
            For Each item In [Enum].GetValues(GetType(ReportDataNeeded))
                l(CType(item, ReportDataNeeded)) = False
            Next
            l(ReportDataNeeded.Professor) = True
            Return l
        End Get
    End Property


    ''' <summary>
    ''' Carrier handed to both async callbacks; it adds the dialog options to the session and
    ''' application data that DTOReport supplies as MySession and MyApp.
    ''' </summary>
    Private Class MyData
        Inherits DTOReport

        Public Property Config As PrePrintDTO
    End Class

    Private Sub Print()


        ' The click message is published before validation, so it goes out even when the warning
        ' below stops the print.
        Bus.Publish(New Msg.ClicouNumaImpressao(SessionId))
        Dim s As SessionHelper = SessionHelper.GetFromSession
        ' Captured on the click and read in GenerateReportPage for every page of the run.
        eObvaRio = Vars.SingularCases.GetManager.ObvaRio
        ' Either a single FK_Professor or a non-empty Professores collection is required; with
        ' neither, a warning is shown and the dialog is not opened.
        If s.Report.FK_Professor = 0 AndAlso (s.Report.Professores Is Nothing OrElse s.Report.Professores.Count = 0) Then
            MyMsg.W(MyMsg.MyWarnings.NaoSelecionouODocente) : Exit Sub
        End If
        PrePrint.Open(AddressOf Print, PrePrint.Opcao.DatadoHorario, PrePrint.Opcao.ComSabado, PrePrint.Opcao.ImprimirDoMesmoGrupo, PrePrint.Opcao.ListaTempos)
    End Sub

    Dim eObvaRio As Boolean = False

    Private Sub Print(data As PrePrintDTO)

        Dim d As New MyData With {.Config = data}
        Dim t As New ASyncTask(300, "", Nothing)
        Dim mys As SessionHelper = SessionHelper.GetFromSession
        ' When Utils.EData rejects the dialog date, the timetable defaults to the next Monday from
        ' now; the value is saved to the session before the task starts.
        If Not Utils.EData(data.DataDoHorario) Then
            mys.Report.DataHorario = InovarMais.Core.Extensions.Dates.GetNext(Now, DayOfWeek.Monday)
        Else
            mys.Report.DataHorario = data.DataDoHorario
        End If
        mys.SetToSession()
        ' StartASyncPrint builds the pages and ShowFinalStream publishes them; both get the same
        ' MyData instance.
        t.Run(AddressOf StartASyncPrint, d, AddressOf ShowFinalStream, d)
    End Sub
    Private Sub StartASyncPrint(data As MyData)
        ' Teacher ids come from the Professores keys when present; with none, the single
        ' FK_Professor is used, so at least one page is attempted.
        Dim prof As List(Of Integer) = If(data.MySession.Report.Professores Is Nothing, New List(Of Integer), data.MySession.Report.Professores.Keys.ToList)
        If Not prof.Any() Then
            prof.Add(data.MySession.Report.FK_Professor)
        End If
        For Each fk In prof
            Dim grupos = InovarServices.GrupoDisciplinarService.GetListaGruposDocente(fk)
            GenerateReportPage(data, fk)
            ' Colleagues are added only when the teacher has at least one group and the same-group
            ' option was chosen; group ids are made distinct before the lookup, and the current
            ' teacher's id is removed from the result.
            If grupos.Count > 0 And data.Config.ImprimirDocentesDoMesmoGrupo Then
                Dim lstProfGrupoDist As List(Of Integer) = InovarServices.GrupoDisciplinarService.GetDocentesPorGrupos((From x In grupos Select x.id).
                                                                        Distinct.ToList())
                lstProfGrupoDist.Remove(fk)
                For Each item In lstProfGrupoDist
                    GenerateReportPage(data, item)
                Next

            End If

        Next
    End Sub

    Private Sub ShowFinalStream(data As MyData)
        _pdf = Me.PublishWithFileName(_send, data.Config, Me.NomeReduzidoRelatorio)
    End Sub

    Private Sub GenerateReportPage(data As MyData, fkProfessor As Integer)
        ' Start is the Monday and end the Saturday of the week GetWeekDates returns for
        ' DataHorario, even when the Saturday column is not printed.
        Dim week = InovarMais.Core.Extensions.Dates.GetWeekDates(data.MySession.Report.DataHorario, False)
        Dim datainicio = week.Find(Function(x) x.DayOfWeek = DayOfWeek.Monday)
        Dim datafim = week.Find(Function(x) x.DayOfWeek = DayOfWeek.Saturday)
        ' The new timetable layout is used unless the fixed time-list option was chosen.
        Dim NovaVersaoHorarios As Boolean = Not data.Config.ListaTemposFixo
        'Begin Using
        Using dsimp As New sd.ImpressoesService,
            dsTurma As New sd.TurmaServiceNovoLayout

            Dim hdata = New imp.EB067_Professor().Listar(fkProfessor, datainicio, datafim, data.MySession.AnoLectivo.Inteiro,
                                                          data.MyApp.Config_profissional.SumariosPorHoraInicioFim,
                                                         data.MyApp.Config_profissional.AnoCurricular123, NovaVersaoHorarios)
            Dim Horario = hdata.ToTypedList(Of Relatorios.Common.SubHorario.DiaHorario)()

            Using rpt As New Relatorios.Alunos.EB067_HLP.Relatorio("EB067P")
                Dim formula = New Relatorios.Alunos.EB067_HLP.Formula() With {
                        .AnoLetivo = data.MySession.AnoLectivo.Texto,
                        .Professor = New DALIDENT.Professor(fkProfessor).Nome,
                        .Horario = Horario,
                        .NovaVersaoHorario = NovaVersaoHorarios
                    }


                ' ComSabado picks the layout with two weekend days; otherwise the normal layout is
                ' used.
                If data.Config.ComSabado Then rpt.SetToReport(Relatorios.Common.SubHorario.Tipo.TipoCom2DiasFimDeSemana, formula) _
                Else rpt.SetToReport(Relatorios.Common.SubHorario.Tipo.TipoNormal, formula)
                If eObvaRio Then
                    rpt.setImagemFSE(False)
                End If
                ' Each page is appended here; ShowFinalStream later publishes everything appended
                ' during the run.
                AddPage(rpt, data.Config.Formato, False)
            End Using 'End Using rpt

        End Using 'End Using impressao


    End Sub

End Class
