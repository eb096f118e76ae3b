' Builds the "Agenda Atividades" report (EB188) as a report button. The constructor wires the
' click to Print(), which opens the PrePrint options dialog; the chosen options come back to
' Print(opcoes). Print(opcoes) starts an ASyncTask that runs either the per-class path
' (GenerateReports, then GenerateReport) or the per-school path (GenerateReports2, then
' GenerateReportEscola), and then FinalReportGenerate. Both paths turn each day's agenda entries
' into Formula rows, one row per distinct start/end time, and add one report page per class or per
' school through AddPage. FinalReportGenerate publishes the pages using the shared _send flag and
' keeps the resulting bytes in _pdf.
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports InovarServices.DALDTOs
Imports TelerikReports = Telerik.Reporting
Imports Relatorios.Alunos
Imports InovarMais.Core.Extensions
Imports InovarMais.Core.Extensions.Data
Imports InovarServices


Public Class EB188
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Passed as the first argument of PublishWithFileName in FinalReportGenerate. It starts as
    ''' True and is changed only by Print(send), which never resets it, so the last value given
    ''' applies to later runs.
    ''' </summary>
    Private _send As Boolean = True

    Public Sub New()

        ' Besides being the visible caption, ButtonText is later fed back into
        ' NomeReduzidoRelatorio, which gives the published file its name.
        Me.ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), "EB188")
        Me.ButtonToolTip = "Agenda Atividades"

        Me.SetActionToPrintClick(AddressOf Print)

    End Sub

    ''' <summary>
    ''' Filled only by FinalReportGenerate, so it stays Nothing until a generation run finishes.
    ''' </summary>
    Private _pdf As Byte()

    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    ''' <summary>
    ''' Devolve o nome extenso do relatório
    ''' </summary>
    ''' <returns>Devolve o nome extenso do relatório</returns>
    Public ReadOnly Property NomeExtensoRelatorio() As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return Me.ButtonToolTip
        End Get
    End Property

    ''' <summary>
    ''' Devolve o nome reduzido do relatório
    ''' </summary>
    ''' <returns>Devolve o nome reduzido do relatório</returns>
    Public ReadOnly Property NomeReduzidoRelatorio() As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            ' Recomputed from the current ButtonText on each read, and used as the file name when
            ' publishing.
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString(), Me.ButtonText)
        End Get
    End Property

    Public Overloads Sub Print(ByVal send As Boolean) Implements IAmReportButton.Print
        ' The flag must be stored before Print() because the asynchronous run reads it only at the
        ' end.
        _send = send
        Print()
    End Sub

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            ' An empty array, so no teaching level is declared for this report.
            Return {}
        End Get
    End Property

    Public ReadOnly Property NeededData As Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' The dictionary gets one entry per ReportDataNeeded value, so callers can index any
            ' value without a missing-key error.
            Dim dic As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each e In [Enum].GetValues(GetType(ReportDataNeeded))
                ' The Integer key is converted back to the enum key type. Every value starts as
                ' not needed.
                dic(CInt(e)) = False
            Next
            ' Only the single class and the class list are flagged as needed, matching the two
            ' session sources GenerateReport reads.
            dic(ReportDataNeeded.Turma) = True
            dic(ReportDataNeeded.Turmas) = True
            Return dic
        End Get
    End Property


    Private Overloads Sub Print()

        ' AddressOf Print resolves to the overload that takes a PrePrintDTO, so that overload
        ' becomes the dialog's callback.
        PrePrint.Open(AddressOf Print,
                      PrePrint.Opcao.Tempo_Horas,
                      PrePrint.Opcao.Mes2,
                      PrePrint.Opcao.PDF_Excel,
                      PrePrint.Opcao.DataInicio_DataTermo,
                      PrePrint.Opcao.Vista,
                      PrePrint.Opcao.ComHorario)

    End Sub


    Private Overloads Sub Print(ByVal opcoes As PrePrintDTO)

        ' The generation step runs first, then FinalReportGenerate, which receives opcoes in its
        ' own argument array.
        Dim t As New ASyncTask(300, "", Nothing)
        Dim myRpo As New DTOReport()

        If (opcoes.VistaPorEscola) Then
            t.Run(AddressOf GenerateReports2, New Object() {opcoes, myRpo}, AddressOf FinalReportGenerate, New PrePrintDTO() {opcoes})
        Else
            ' FK_Turma is read here, on the calling thread, and travels as the third array element
            ' that GenerateReports unpacks.
            t.Run(AddressOf GenerateReports, New Object() {opcoes, myRpo, myRpo.MySession.Report.FK_Turma}, AddressOf FinalReportGenerate, New PrePrintDTO() {opcoes})
        End If
    End Sub

    Private Overloads Sub GenerateReports(ByVal args As Object())
        ' The element order must match the array built in Print(opcoes). Reordering either side
        ' breaks the casts.
        Dim opcoes As PrePrintDTO = args(0)
        Dim myRpo As DTOReport = args(1)
        Dim pk_Turma As Integer = args(2)
        GenerateReport(opcoes, myRpo, pk_Turma)
    End Sub

    Private Overloads Sub GenerateReports2(ByVal args As Object())
        Dim opcoes As PrePrintDTO = args(0)
        Dim myRpo As DTOReport = args(1)

        GenerateReportEscola(opcoes, myRpo)
    End Sub

    Private Overloads Sub FinalReportGenerate(ByVal args As Object())
        Dim opcoes As PrePrintDTO = args(0)
        ' Publishes every page added during generation and keeps the returned bytes for the PDF
        ' property.
        _pdf = PublishWithFileName(_send, opcoes, Me.NomeReduzidoRelatorio)
    End Sub


    Private Overloads Sub GenerateReport(ByVal opcoes As PrePrintDTO, ByVal myrpo As DTOReport, ByVal pk_Turma As Integer)

        ' With no selected class and an empty class list there is nothing to print, so no page is
        ' added.
        If pk_Turma = 0 And myrpo.MySession.Report.Turmas.Count = 0 Then

            Exit Sub

        End If

        ' The class list holds FK_Turma first, then the session keys. The later Distinct removes
        ' repeats: FK_Turma 12 with Turmas {12, 15} gives 12, 12, 15, which is processed as 12 and
        ' 15.
        Dim lstTurmas As New List(Of Integer)
        If pk_Turma > 0 Then lstTurmas.Add(pk_Turma)

        If myrpo.MySession.Report.Turmas.Count > 0 Then lstTurmas.AddRange(myrpo.MySession.Report.Turmas.Keys.ToList())

        Dim Turma, AnoTurma As String
        Dim hole As System.Data.DataRowCollection
        Dim diaRow As System.Data.DataRow
        Dim diaData As Date
        Dim dadosAgenda As List(Of DTOAgendaProfessor)
        Dim dadosAgendaD As IEnumerable(Of DTOAgendaProfessor)
        Dim tempo As String
        Dim temAgenda As Boolean

        '########################## SINOPSE (Intervalo permanente ) #############################
        Dim isByDate As Boolean = False
        Dim datasInicioTermo As Date = Nothing
        Dim dataTermo As Date = Nothing

        ' A chosen month takes precedence over the date range. For month 2 in a leap
        ' AnoCivilDoMes, DaysInMonth returns 29, so the period covers day 1 to day 29.
        If opcoes.MesNumero > 0 Then

            datasInicioTermo = New Date(opcoes.AnoCivilDoMes, opcoes.MesNumero, 1)
            Dim day As Integer = Date.DaysInMonth(opcoes.AnoCivilDoMes, opcoes.MesNumero)
            dataTermo = New Date(opcoes.AnoCivilDoMes, opcoes.MesNumero, day)

        Else

            ' Marks each row through EntreDatas, so the report knows the period came from explicit
            ' dates rather than a month.
            isByDate = True
            datasInicioTermo = opcoes.DataInicio
            dataTermo = opcoes.DataTermo

        End If
        '########################################################################################

        For Each pk_Turma In lstTurmas.Distinct

            Dim servTurma As New InovarServices.EnsinoBasico.TurmaService
            Dim servAprendizagensPorAno As New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout
            Dim servProxy As New InovarServices.EnsinoBasico.ProfessorService

            ' Rows for this class only. Each class gets its own report instance and page.
            Dim fmls As New List(Of EB188_AgendaTurma.Formula)


            Turma = servTurma.DaDesignacaoTurma(pk_Turma)
            AnoTurma = servTurma.DaNomeAnoTurma(pk_Turma)


            ' The period caption is built once per class from the resolved start and end dates,
            ' for example "de 01/02/… a 29/02/…".
            Dim titulo = "de " & datasInicioTermo.To_ddmmyyyy_ZeroPadded & " a " & dataTermo.To_ddmmyyyy_ZeroPadded


            ' Fim Dados Sessão
            ' Dados Periodo

            hole =
                If(opcoes.ComHorario,
                   servProxy.DalistaDiasMesHorarioProfessor(datasInicioTermo, dataTermo, pk_Turma).Rows,
                   servProxy.DalistaDiasMesAgendaProfessor(datasInicioTermo, dataTermo, pk_Turma).Rows)

            ' Each row of hole is one day of the period. With ComHorario the day list comes from
            ' the timetable query, otherwise from the agenda query.
            For Each diaRow In hole

                diaData = DataRows.Try(diaRow, "Dia")
                ' The entries fetched for this day are bounded by the class's configured start of
                ' the first term and end of the third term.
                dadosAgenda = servAprendizagensPorAno.DaDadosAgendaEHorarioProfessorDia(diaData, pk_Turma, myrpo.MySession.AnoLectivo.ID, myrpo.MySession.ConfigTurmaGlobal.Inicio1P(pk_Turma), myrpo.MySession.ConfigTurmaGlobal.Fim3P(pk_Turma), opcoes.ComHorario)

                ' só se for horario



                Dim hh = From x In dadosAgenda Where x.ActividadeHorario <> "" Select x.HoraInicio, x.HoraTermo Distinct



                ' Each distinct start/end pair among entries with a non-empty activity becomes one
                ' row. Entries without an activity never produce a row.
                For Each hr In hh


                    ' Dados do horário actual


                    ' Dados atividades de cada horário
                    dadosAgendaD = From X As DTOAgendaProfessor In dadosAgenda
                                   Where X.HoraInicio = hr.HoraInicio _
                                   And X.HoraTermo = hr.HoraTermo


                    ' Reset for each time slot so that values from the previous slot do not leak
                    ' into this row.
                    Dim dadosAgendaPorTempo As New List(Of String)
                    temAgenda = False
                    tempo = ""

                    ' Activities accumulate, but temAgenda and tempo keep the last matching
                    ' entry's values. Two entries "Math" and "Lab" in the same slot give the text
                    ' "Math | Lab".
                    For Each DTO In dadosAgendaD

                        ' se tiver atividade porque é com agenda 
                        If DTO.ActividadeHorario <> "" Then

                            ' tem agenda na marcação

                            temAgenda = DTO.Agenda
                            dadosAgendaPorTempo.Add(DTO.ActividadeHorario)
                            tempo = DTO.Tempo
                            ' Replaces the period label with the literal "start - end" times when
                            ' that option is chosen.
                            If opcoes.HoraInicioHoraTermo Then

                                tempo = DTO.HoraInicio & " - " & DTO.HoraTermo

                            End If

                        End If

                    Next

                    ' One row per day per time slot. Colorir can only be True in timetable mode.
                    fmls.Add(New EB188_AgendaTurma.Formula With {
                             .Ano = opcoes.AnoCivilDoMes,
                             .AnoTurma = AnoTurma,
                             .Atividade = String.Join(" | ", dadosAgendaPorTempo),
                             .Colorir = If(Not opcoes.ComHorario, False, temAgenda),
                             .Data = diaData,
                             .IDRelatorio = "EB188",
                             .Mes = opcoes.MesDesignacao,
                             .Tempo = tempo,
                             .Turma = Turma,
                             .EntreDatas = isByDate,
                             .Datas = titulo})
                Next
            Next

            ' Classes without any rows are skipped, so no empty page is produced.
            If fmls.Count = 0 Then Continue For

            ' The constructor flag is True whenever the detected country is not Portugal.
            Using rel As New EB188_AgendaTurma.RelatorioEB188(Culture.GetCountry() <> Culture.Country.Portugal)
                rel.SetToReport(fmls)
                ' INOVAR-WEBPAGE
                AddPage(rel, opcoes.Formato, False)
            End Using

        Next
    End Sub

    ''' <summary>
    ''' Produces one page per active school, combining all of that school's classes for the academic
    ''' year. Unlike GenerateReport, it does not mark rows with EntreDatas or a period caption.
    ''' </summary>
    Private Overloads Sub GenerateReportEscola(ByVal opcoes As PrePrintDTO, ByVal myrpo As DTOReport)

        Dim servT As New InovarServices.EnsinoBasico.TurmaService
        Dim servP As New InovarServices.EnsinoBasico.ProfessorServiceNovoLayout
        Dim servProf As New InovarServices.EnsinoBasico.ProfessorService
        Dim esc = New GLOBAL_.EscolaService().DaEscolasAtivasAgrpCombo()

        Dim datasInicioTermo As Date = Nothing
        Dim dataTermo As Date = Nothing

        ' Same period rule as GenerateReport: a chosen month overrides the start and end dates.
        If opcoes.MesNumero > 0 Then

            datasInicioTermo = New Date(opcoes.AnoCivilDoMes, opcoes.MesNumero, 1)
            Dim day As Integer = Date.DaysInMonth(opcoes.AnoCivilDoMes, opcoes.MesNumero)
            dataTermo = New Date(opcoes.AnoCivilDoMes, opcoes.MesNumero, day)

        Else

            datasInicioTermo = opcoes.DataInicio
            dataTermo = opcoes.DataTermo

        End If

        For Each e In esc

            ' Busca de dados
            Dim hel = New InovarServices.EnsinoBasico.TurmaService().ListaTurmasDaEscola(e.PK_EscolaAgrupamento, myrpo.MySession.AnoLectivo.Inteiro)

            '########################## SINOPSE (Intervalo permanente ) #############################
            Dim fmls As New List(Of EB188_AgendaEscola_3.Formula)
            '########################################################################################
            For Each t In hel

                Dim pk_Turma As Integer = t.PK_Turma

                Dim Turma, AnoTurma As String
                Dim hole As System.Data.DataRowCollection
                Dim diaRow As System.Data.DataRow
                Dim diaData As Date
                Dim dadosAgenda As List(Of DTOAgendaProfessor)
                Dim dadosAgendaD As IEnumerable(Of DTOAgendaProfessor)
                Dim tempo As String
                Dim temAgenda As Boolean


                Turma = servT.DaDesignacaoTurma(pk_Turma)
                AnoTurma = servT.DaNomeAnoTurma(pk_Turma)

                ' Fim Dados Sessão
                ' Dados Periodo

                hole =
                If(opcoes.ComHorario,
                   servProf.DalistaDiasMesHorarioProfessor(datasInicioTermo, dataTermo, pk_Turma).Rows,
                   servProf.DalistaDiasMesAgendaProfessor(datasInicioTermo, dataTermo, pk_Turma).Rows)

                For Each diaRow In hole

                    diaData = DataRows.Try(diaRow, "Dia")
                    dadosAgenda = servP.DaDadosAgendaEHorarioProfessorDia(diaData, pk_Turma, myrpo.MySession.AnoLectivo.ID, myrpo.MySession.ConfigTurmaGlobal.Inicio1P(pk_Turma), myrpo.MySession.ConfigTurmaGlobal.Fim3P(pk_Turma), opcoes.ComHorario)

                    ' só se for horario



                    Dim hh = From x In dadosAgenda Where x.ActividadeHorario <> "" Select x.HoraInicio, x.HoraTermo Distinct

                    For Each hr In hh

                        ' Dados do horário actual

                        ' Dados atividades de cada horário
                        dadosAgendaD = From X As DTOAgendaProfessor In dadosAgenda
                                       Where X.HoraInicio = hr.HoraInicio _
                                       And X.HoraTermo = hr.HoraTermo


                        Dim dadosAgendaPorTempo As New List(Of String)
                        temAgenda = False
                        tempo = ""

                        For Each DTO In dadosAgendaD

                            ' se tiver atividade porque é com agenda 
                            If DTO.ActividadeHorario <> "" Then

                                ' tem agenda na marcação

                                temAgenda = DTO.Agenda
                                dadosAgendaPorTempo.Add(DTO.ActividadeHorario)
                                tempo = DTO.Tempo
                                If opcoes.HoraInicioHoraTermo Then

                                    tempo = DTO.HoraInicio & " - " & DTO.HoraTermo

                                End If

                            End If

                        Next

                        ' The class label combines the year name and the class designation,
                        ' because one page mixes several classes.
                        fmls.Add(New EB188_AgendaEscola_3.Formula With {
                                 .Ano = opcoes.AnoCivilDoMes,
                                 .Atividade = String.Join(" | ", dadosAgendaPorTempo),
                                 .Colorir = If(Not opcoes.ComHorario, False, temAgenda),
                                 .Data = diaData,
                                 .IDRelatorio = "EB188",
                                 .Mes = opcoes.MesDesignacao,
                                 .Tempo = tempo,
                                 .Turma = AnoTurma & " " & Turma})

                    Next

                Next

            Next

            ' Schools whose classes produced no rows add no page.
            If fmls.Count > 0 Then

                Using rel As New EB188_AgendaEscola_3.RelatorioEB188(Culture.GetCountry() <> Culture.Country.Portugal)
                    rel.SetToReport(fmls)

                    ' INOVAR-WEBPAGE
                    AddPage(rel, opcoes.Formato, False)
                End Using

            End If


        Next

    End Sub

End Class
