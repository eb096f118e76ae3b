' Builds a per-school report of lesson summaries that were not written between two chosen dates,
' with one page per selected school. A click opens the pre-print dialog for the date range and
' output format. Its callback starts a background task that runs GeneratePage and then EndAsync,
' which publishes the pages added so far and keeps the returned bytes for PDF. Print(send) sets
' whether the result is sent before the same flow runs. Within each school, entries that differ
' only by shift are merged into one row, and rows where the teacher was absent are shown in red.
Imports System.ComponentModel
Imports Gizmox.WebGUI.Forms
Imports Relatorios.Alunos
Imports InovarDal.Dal
Imports InovarMais.Core.Extensions
Imports System.Windows.Forms
Imports InovarServices
Imports i9.Services
Imports InovarServices.EnsinoBasico
Imports InovarServices.GLOBAL_
Imports MembershipRolesProfiles
Imports InovarMais.Core.Shared
Imports InovarMais.Core.Web.Extensions.UI

Public Class EB144a
    Inherits ButtonTelerik
    Implements IAmReportButton

    ''' <summary>
    ''' Read only when publishing in EndAsync. It defaults to True for a plain button click, and
    ''' Print(send) overwrites it before the dialog opens.
    ''' </summary>
    Private _send As Boolean = True
    ''' <summary>
    ''' Holds the published output once EndAsync has run, and stays Nothing until the background
    ''' task finishes.
    ''' </summary>
    Private _pdf As Byte()
    Public ReadOnly Property PDF As Byte() Implements IAmReportButton.PDF
        Get
            Return _pdf
        End Get
    End Property

    Public Sub New()
        ButtonText = PrintHelper.DevolveNomeRelatorioComCertificacao(Me.ToString, "EB144a")
        ButtonToolTip = "Relação de sumários não elaborados por escola (entre datas)"
        Me.SetActionToPrintClick(AddressOf Print)
    End Sub

    Public Sub Print(send As Boolean) Implements IAmReportButton.Print
        Me._send = send
        Print()
    End Sub
    Public ReadOnly Property NomeExtensoRelatorio As String Implements IAmReportButton.NomeExtensoRelatorio
        Get
            Return ButtonToolTip
        End Get
    End Property

    Public ReadOnly Property NomeReduzidoRelatorio As String Implements IAmReportButton.NomeReduzidoRelatorio
        Get
            Return PrintHelper.DevolveNomeRelatorioComCertificacao(ToString(), ButtonText)
        End Get
    End Property

    Public ReadOnly Property NiveisEnsino() As InovarServices.EnsinoBasico.NivelEnsino() Implements IAmReportButton.NiveisEnsino
        Get
            Return New NivelEnsino() {}
        End Get
    End Property

    Public ReadOnly Property NeededData() As System.Collections.Generic.Dictionary(Of ReportDataNeeded, Boolean) Implements IAmReportButton.NeededData
        Get
            ' Every ReportDataNeeded flag starts off and only Escolas is turned on, because
            ' GeneratePage loops over the schools chosen in the session.
            Dim res As New Dictionary(Of ReportDataNeeded, Boolean)
            For Each val As ReportDataNeeded In [Enum].GetValues(GetType(ReportDataNeeded))
                res(val) = False
            Next
            res(ReportDataNeeded.Escolas) = True
            Return res
        End Get
    End Property

    Private Sub Print()
        PrePrint.Open(AddressOf Imprime, PrePrint.Opcao.DataInicio_DataTermo, PrePrint.Opcao.PDF_DOC_Excel)
    End Sub

    Public Overridable Function GetReportType() As CrystalDecisions.CrystalReports.Engine.ReportDocument
        Return New EB144_Relacao_Horarios_NaoElaborados_DoDiaA()
    End Function

    Private Sub Imprime(opcoes As PrePrintDTO)
        ' GeneratePage receives an object array holding the dialog options and a fresh DTOReport,
        ' and the same options go to EndAsync. GeneratePage unpacks the array by position, so the
        ' order must stay options first, then DTOReport.
        Dim BW As New ASyncTask(6000, "", Nothing)
        BW.Run(AddressOf GeneratePage, {opcoes, New DTOReport}, AddressOf EndAsync, opcoes)
    End Sub

    Private Sub GeneratePage(parametros As Object)
        Dim fs As New FaltaSumarios
        Dim opcoes As PrePrintDTO = DirectCast(DirectCast(parametros, Object())(0), PrePrintDTO)
        Dim DadosModal As DTOReport = DirectCast(parametros(1), DTOReport)
        Dim datainicio = opcoes.DataInicio
        Dim dataTermo = opcoes.DataTermo

        Dim DiaAsString, HoraAsString, horaFormatada, nomeTurmaFormatada As String
        ' Holds the rows for the current school only. It is replaced by a new list after each
        ' page, so one school's rows do not carry over to the next page.
        Dim formula As New List(Of Relatorios.Alunos.EB144a.Formula)
        Dim report As New Relatorios.Alunos.EB144a(New Relatorios.Alunos.EB144a.Construtor With
                                                  {.DataInicio = datainicio.To_ddmmyyyy_ZeroPadded,
                                                   .DataTermo = dataTermo.To_ddmmyyyy_ZeroPadded,
                                                   .IDRelatorio = Me.NomeReduzidoRelatorio})


        ' Composite format that wraps a value in a red span. It is applied to the class, day,
        ' subject and time cells, but never to the teacher or school, when the teacher was absent.
        Dim htmlRed = "<span style=""color:red"">{0}</span>"

        For Each escola As InovarServices.DALDTOs.DTOEscolasAgrup In DadosModal.MySession.Report.ListaEscolasEscolhidas

            Dim lista = fs.SumariosNaoElaboradosEntreDatasPorEscola(datainicio, dataTermo, DadosModal.MySession.AnoLectivo.Inicio1PGlobal, escola.PK_EscolaAgrupamento, False, DadosModal.MyApp.Config.NumPautaTurmaProcesso, True, DadosModal.MySession.Report.FK_Turma)

            ' Collects the PK_Horario values already printed inside a merged row, so those entries
            ' are skipped when the loop reaches them. It is rebuilt for each school.
            Dim hrsalunoComaula As New List(Of Integer)
            ' A school with no pending summaries produces no page.
            If lista.Count = 0 Then Continue For

            ' Sorting by date, then teacher, start time and subject fixes the row order on the
            ' page. It also decides which entry of a merged group is printed, because that entry
            ' is the first one the loop reaches.
            For Each dto In lista.OrderBy(Function(x) Utils.CData(CStr(x.DataSumario))).ThenBy(Function(x) x.ProfessorOriginal).ThenBy(Function(x) x.HoraInicio).ThenBy(Function(x) x.Disciplina)
                Dim hr = dto
                If Not hrsalunoComaula.Contains(dto.PK_Horario) Then
                    ' Finds the same lesson (same date, start time, teacher, class and subject) in
                    ' other shifts. The Turno test leaves out the current entry itself.
                    Dim ListaHorarios = lista.Where(Function(x) x.DataSumario = hr.DataSumario AndAlso x.HoraInicio = hr.HoraInicio AndAlso x.PK_ProfessorOriginal = hr.PK_ProfessorOriginal AndAlso x.PK_Turma = hr.PK_Turma AndAlso x.PK_Disciplina = hr.PK_Disciplina AndAlso x.Turno <> hr.Turno)
                    If Not IsNothing(ListaHorarios) AndAlso ListaHorarios.Any Then
                        Dim TurnosHR As New List(Of Integer)
                        Dim hrsID As New List(Of Integer)
                        For Each hora In ListaHorarios
                            TurnosHR.Add(hora.Turno)
                            ' Only non-zero ids are recorded for skipping.
                            If hora.PK_Horario <> 0 Then hrsID.Add(hora.PK_Horario)
                        Next
                        TurnosHR.Add(dto.Turno)
                        ' Example: the current entry is shift 2 and matches are found in shifts 3
                        ' and 1, so TurnosHR is 3, 1, 2. It is sorted and printed as "Subject (T1
                        ' / T2 / T3)".
                        horaFormatada = dto.Disciplina & " (T" & String.Join(" / T", TurnosHR.OrderBy(Function(x) x)) & ")"
                        hrsalunoComaula.AddRange(hrsID)
                    Else
                        ' With no matching shifts, the shift appears only when the subject has
                        ' more than one shift, for example "Subject(T2)", with no space before the
                        ' bracket.
                        horaFormatada = If(dto.DisciplinaTemMaisD1Turno, dto.Disciplina & "(T" & dto.Turno & ")", dto.Disciplina)
                    End If

                    nomeTurmaFormatada = dto.Ano & " " & dto.Turma
                    DiaAsString = InovarMais.Core.Extensions.Dates.To_ddmmyyyy_ZeroPadded(dto.DataSumario)
                    HoraAsString = horaFormatada
                    Dim tempo = dto.Tempo
                    ' When ProfessorNaoFaltou is False, the class, day, subject and time are
                    ' wrapped in red, and " (Faltou)" is appended to the subject.
                    If Not dto.ProfessorNaoFaltou Then
                        nomeTurmaFormatada = String.Format(htmlRed, nomeTurmaFormatada)
                        DiaAsString = String.Format(htmlRed, DiaAsString)
                        HoraAsString = String.Format(htmlRed, HoraAsString & " (Faltou)")
                        tempo = String.Format(htmlRed, tempo)
                    End If
                    formula.Add(New Relatorios.Alunos.EB144a.Formula With {.AnoTurma = nomeTurmaFormatada, .Dia = DiaAsString, .Disciplina = HoraAsString, .Hora = tempo, .Professor = dto.ProfessorOriginal, .Escola = escola.NomeEscola})
                End If
            Next
            ' The same report object receives each school's rows in turn. AddPage adds it as a
            ' page in the chosen format, and then the list is reset for the next school.
            report.AddSource(formula)
            report.SetToReport()
            Me.AddPage(report, opcoes.Formato, False)
            formula = New List(Of Relatorios.Alunos.EB144a.Formula)
        Next
    End Sub

    Private Sub EndAsync(opcoes As PrePrintDTO)
        ' Runs after GeneratePage. It publishes the added pages using the stored _send flag and
        ' the dialog options, and keeps the result for the PDF property.
        _pdf = PublishWithFileName(_send, opcoes, NomeReduzidoRelatorio)
    End Sub

End Class
