' Lists, one page per day, the lessons whose summary is missing or whose teacher was absent, from
' a report button that can also be run from code. A click or Print(send) opens the pre-print
' dialog for a date range and hours. Its callback, Imprime, runs an asynchronous task that fetches
' the rows, builds the daily pages and then publishes them. The result is kept in _pdf for the PDF
' property. The _send flag set by Print(send) is read only at publish time, and GetReportType
' picks which of the two page builders runs.
Imports InovarServices.EnsinoBasico
Imports Relatorios.Alunos
Imports Gizmox.WebGUI.Forms
Imports InovarMais.Core.Extensions

Public Class EB114
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Read only at publish time and kept between calls, so a button click made after Print(False)
    ''' also publishes with False.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Stays Nothing until EndASyncTaskToPrintReport has run once.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property
    Public Sub New()
        MyBase.New
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), "EB114")
        ButtonToolTip = "Relação de sumários não elaborados por professor"

        SetActionToPrintClick(AddressOf Print)
    End Sub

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

    Public ReadOnly Property NiveisEnsino As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so the report is tied to no teaching level.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Maps every ReportDataNeeded value to False, so no extra data is requested before
            ' printing; the Object key from the non-generic enumerator is converted when it is
            ' assigned.
            Dim rt As New System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean)
            Dim Rit As System.Collections.IEnumerator
            Rit = System.[Enum].GetValues(GetType(ReportDataNeeded)).GetEnumerator
            While (Rit.MoveNext)
                Dim valor As Object
                valor = Rit.Current
                rt(valor) = False
            End While

            Return rt
        End Get
    End Property

    Private Sub Print()
        ' Asks for a start date, an end date and an hour range; Imprime runs only when the dialog
        ' calls it back with the chosen options.
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.Tempo_Horas)
    End Sub

    ''' <summary>
    ''' Overridable so a derived button can return another report;
    ''' StartASyncTaskToGenerateReportsPages uses only its runtime type to choose the page builder.
    ''' </summary>
    Public Overridable Function GetReportType() As Telerik.Reporting.Report
        Return New Global.Relatorios.Alunos.EB114(New Global.Relatorios.Alunos.EB114.Construtor)
    End Function

    Private Sub Imprime(opcoes As PrePrintDTO)
        ' The options object is passed twice: inside the argument array for page generation, and
        ' alone as the state handed to EndASyncTaskToPrintReport, which publishes after the pages
        ' have been added.
        Dim task As New ASyncTask(6000)

        '29112017
        'Versão com query otimizada
        task.Run(AddressOf StartASyncTaskToGenerateReportsPages, New Object() {opcoes, New DTOReport}, AddressOf EndASyncTaskToPrintReport, opcoes)
    End Sub

    Private Sub StartASyncTaskToGenerateReportsPages(args As Object())

        Dim profs As New InovarServices.FaltaSumarios

        Dim opcoes As PrePrintDTO = DirectCast(args(0), PrePrintDTO)
        Dim DTOReport As DTOReport = DirectCast(args(1), DTOReport)

        ' Rows are sorted by date, then teacher, then start hour; the stable per-day grouping
        ' below keeps this order, and that order decides which of two paired shift rows gets
        ' listed.
        Dim Sumarios As List(Of InovarServices.FaltaSumarios.DTOFaltasSumarios) = profs.FaltasProfessoresSumariosEntreDatas(opcoes.DataInicio, opcoes.DataTermo, DTOReport.MySession.AnoLectivo.Inicio1PGlobal, False, DTOReport.MyApp.Config.NumPautaTurmaProcesso, opcoes.HoraInicioHoraTermo).OrderBy(Function(x) x.DataSumario).ThenBy(Function(x) x.ProfessorOriginal).ThenBy(Function(x) x.HoraInicio).ToList

        Dim ReportType As Type = GetReportType.GetType
        ' A report type other than EB144 or EB114 adds no pages, so the published output is empty.
        If ReportType = GetType(Global.Relatorios.Alunos.EB144) Then
            Implementa_EB144(Sumarios, opcoes)
        ElseIf ReportType = GetType(Global.Relatorios.Alunos.EB114) Then
            'NOVO RELATÓRIO: Apenas sumários não elaborados
            Implementa_EB114(Sumarios, opcoes)
        End If

    End Sub

    Private Sub Implementa_EB114(Sumarios As List(Of InovarServices.FaltaSumarios.DTOFaltasSumarios), opcoes As PrePrintDTO)
        ' Emptied at the start of each day, so a slot key added here is skipped only on the
        ' current day.
        Dim HorarioJaCheioNoPeriodo As New List(Of Integer)

        ' Format wrapper that colours a cell red in the report's HTML text.
        Dim ComCorVermelha As String = "<span style=""color:red"">{0}</span>"
        For Each g In Sumarios.OrderBy(Function(x) x.DataSumario.Date).GroupBy(Function(x) x.DataSumario.Date)
            Dim aux_form As New List(Of Global.Relatorios.Alunos.EB114.Formula)
            HorarioJaCheioNoPeriodo.Clear()

            For Each í In g

                ' Keeps a row when its summary is missing or its teacher was absent; And evaluates
                ' both sides here, giving the same result as the OrElse test in Implementa_EB144.
                If Not (í.SumarioFeito And í.ProfessorNaoFaltou) AndAlso Not HorarioJaCheioNoPeriodo.Contains(í.PK_Horario) Then

                    ' Searches all rows, not only this day's, for the same teacher at the same
                    ' date-time and start hour in another shift, whatever that row's own summary
                    ' or absence state.
                    Dim professor1turno As InovarServices.FaltaSumarios.DTOFaltasSumarios = Sumarios.FirstOrDefault(Function(x) x.DataSumario = í.DataSumario AndAlso x.HoraInicio = í.HoraInicio AndAlso x.PK_ProfessorOriginal = í.PK_ProfessorOriginal AndAlso x.Turno <> í.Turno)

                    Dim NomeDisciplina As String = ""

                    If Not IsNothing(Professor1turno) Then

                        NomeDisciplina = í.Disciplina & " (T" & í.Turno & " / T" & Professor1turno.Turno & ")"
                        ' Example: a teacher at 10:00 in T1 with slot 5 and in T2 with slot 6. The
                        ' T1 row is listed as "Mat (T1 / T2)" and slot 6 is marked, so a T2 row
                        ' met later that day is skipped. A partner slot of 0 is never marked.
                        If Professor1turno.PK_Horario <> 0 Then

                            'Professor trabalha neste turno e noutro turno no mesmo dia e horário 
                            'ele escondeu a disciplina de um dos turnos. Assim, como este turno já foi cheio no dia 
                            'deixa de lhe permitir jogar a esse turno(que é repetido) outra disciplina
                            HorarioJaCheioNoPeriodo.Add(Professor1turno.PK_Horario)

                        End If

                    Else

                        ' With no partner row, the shift is shown only when the discipline runs in
                        ' more than one shift.
                        NomeDisciplina = If(í.DisciplinaTemMaisD1Turno, í.Disciplina & " (T" & í.Turno & ")", í.Disciplina)

                    End If
                    Dim tempo As String = í.Tempo
                    Dim turma As String = í.Ano & " " & í.Turma

                    ' For an absent teacher, discipline, time and class are each wrapped in the
                    ' red span, and " (Faltou)" is appended to the discipline first.
                    If Not í.ProfessorNaoFaltou Then

                        NomeDisciplina = String.Format(ComCorVermelha, NomeDisciplina & " (Faltou)")
                        tempo = String.Format(ComCorVermelha, tempo)
                        turma = String.Format(ComCorVermelha, turma)

                    End If

                    aux_form.Add(
                        New Global.Relatorios.Alunos.EB114.Formula With {
                            .Disciplina = NomeDisciplina,
                            .Professor = í.ProfessorOriginal,
                            .Tempo = tempo,
                            .Turma = turma
                        })
                End If
            Next

            ' A day with no kept rows produces no page.
            If aux_form.Any Then
                'Observação 120: IDRelatório *apenas* para ter os parâmetros de grupos opcionais
                Dim relatório As New Global.Relatorios.Alunos.EB114(New Global.Relatorios.Alunos.EB114.Construtor With {.Data = g.Key.To_ddmmyyyy_ZeroPadded, .IDRelatorio = NomeReduzidoRelatorio})
                relatório.AddSource(aux_form)
                relatório.SetToReport()

                ' Pages accumulate across days until EndASyncTaskToPrintReport publishes them
                ' together.
                AddPage(relatório, opcoes.Formato, False)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Uses the same filter and shift pairing as Implementa_EB114 but fills EB144 rows; here the
    ''' class column is never coloured red for an absent teacher.
    ''' </summary>
    Private Sub Implementa_EB144(Sumarios As List(Of InovarServices.FaltaSumarios.DTOFaltasSumarios), opcoes As PrePrintDTO)

        Dim HorarioJaCheioNoPeriodo As New List(Of Integer)

        Dim ComCorVermelha As String = "<span style=""color:red"">{0}</span>"
        For Each g In Sumarios.OrderBy(Function(x) x.DataSumario.Date).GroupBy(Function(x) x.DataSumario.Date)
            Dim aux_form As New List(Of Global.Relatorios.Alunos.EB144.Formula)
            HorarioJaCheioNoPeriodo.Clear()
            For Each í In g
                If Not í.SumarioFeito OrElse Not í.ProfessorNaoFaltou Then

                    If Not HorarioJaCheioNoPeriodo.Contains(í.PK_Horario) Then
                        Dim professor1turno As InovarServices.FaltaSumarios.DTOFaltasSumarios = Sumarios.FirstOrDefault(Function(x) x.DataSumario = í.DataSumario AndAlso x.HoraInicio = í.HoraInicio AndAlso x.PK_ProfessorOriginal = í.PK_ProfessorOriginal AndAlso x.Turno <> í.Turno)

                        Dim NomeDisciplina As String = ""

                        If Not IsNothing(Professor1turno) Then

                            NomeDisciplina = í.Disciplina & " (T" & í.Turno & " / T" & Professor1turno.Turno & ")"
                            If Professor1turno.PK_Horario <> 0 Then

                                'Professor trabalha neste turno e noutro turno no mesmo dia e horário 
                                'ele escondeu a disciplina de um dos turnos. Assim, como este turno já foi cheio no dia 
                                'deixa de lhe permitir jogar a esse turno(que é repetido) outra disciplina
                                HorarioJaCheioNoPeriodo.Add(Professor1turno.PK_Horario)

                            End If

                        Else

                            NomeDisciplina = If(í.DisciplinaTemMaisD1Turno, í.Disciplina & " (T" & í.Turno & ")", í.Disciplina)

                        End If

                        ' Absence is tested as ProfessorNaoFaltou = False, which colours only the
                        ' discipline and the time.
                        aux_form.Add(New Global.Relatorios.Alunos.EB144.Formula With {.Disciplina = If(í.ProfessorNaoFaltou = False, String.Format(ComCorVermelha, NomeDisciplina & " (Faltou)"), NomeDisciplina), .Professor = í.ProfessorOriginal, .Tempo = If(í.ProfessorNaoFaltou = False, String.Format(ComCorVermelha, í.Tempo), í.Tempo), .Turma = í.Ano & " " & í.Turma})
                    End If
                End If

            Next
            If aux_form.Any Then
                'Observação 120: IDRelatório *apenas* para ter os parâmetros de grupos opcionais
                Dim relatório As New Global.Relatorios.Alunos.EB144(New Global.Relatorios.Alunos.EB144.Construtor With {.Data = g.Key.To_ddmmyyyy_ZeroPadded, .IDRelatorio = NomeReduzidoRelatorio})
                relatório.AddSource(aux_form)
                relatório.SetToReport()

                AddPage(relatório, opcoes.Formato, False)
            End If
        Next
    End Sub

    Private Sub EndASyncTaskToPrintReport(tipoFormato As PrePrintDTO)
        ' Publishes every page added by the builder under the short report name, honouring _send;
        ' the returned bytes become the value of the PDF property.
        _pdf = PublishWithFileName(_send, tipoFormato, NomeReduzidoRelatorio)
    End Sub

End Class
